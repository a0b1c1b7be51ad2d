using Dalletro.Forms.Widgets;
using Dalletro.Forms.Widgets.Widgets;
using System.Windows.Forms;
using System.Drawing;
using Label = Dalletro.Forms.Widgets.Widgets.Label;
using ListBox = Dalletro.Forms.Widgets.Widgets.ListBox;
using PictureBox = Dalletro.Forms.Widgets.Widgets.PictureBox;
namespace CSharpWidgetsUIDemo
{
	public partial class FormWidgets :
		Dalletro.Forms.DalletroForm.DalletroForm
	{
		private System.ComponentModel.IContainer components = null;
		private CustomerCollection customers;
		private HostSurface hostSurface1;
		private GradientPanel gradientPanel1;
		private ListBox listBox_customers;
		private Label label_lastName;
		private Label label_firstName;
		private Label label_address1;
		private Label label_address2;
		private Label label_postalCode;
		private Label label_city;
		private Label label_function;
		private PictureBox pictureBox_picture;
		private Checkbox checkbox_private;
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.customers = new CSharpWidgetsUIDemo.CustomerCollection();
			this.hostSurface1 = new Dalletro.Forms.Widgets.HostSurface();
			this.gradientPanel1 = new Dalletro.Forms.Widgets.Widgets.GradientPanel();
			this.listBox_customers = new Dalletro.Forms.Widgets.Widgets.ListBox();
			this.label_lastName = new Dalletro.Forms.Widgets.Widgets.Label();
			this.label_firstName = new Dalletro.Forms.Widgets.Widgets.Label();
			this.label_address1 = new Dalletro.Forms.Widgets.Widgets.Label();
			this.label_address2 = new Dalletro.Forms.Widgets.Widgets.Label();
			this.label_postalCode = new Dalletro.Forms.Widgets.Widgets.Label();
			this.label_city = new Dalletro.Forms.Widgets.Widgets.Label();
			this.label_function = new Dalletro.Forms.Widgets.Widgets.Label();
			this.pictureBox_picture = new Dalletro.Forms.Widgets.Widgets.PictureBox();
			this.checkbox_private = new Dalletro.Forms.Widgets.Widgets.Checkbox();
			((System.ComponentModel.ISupportInitialize)(this.hostSurface1)).BeginInit();
			this.SuspendLayout();
			// 
			// hostSurface1
			// 
			this.hostSurface1.Dock = DockStyle.Fill;
			this.hostSurface1.Location = new Point(3, 25);
			this.hostSurface1.MainContainer = this.gradientPanel1;
			this.hostSurface1.Name = "hostSurface1";
			this.hostSurface1.Size = new Size(394, 241);
			this.hostSurface1.TabIndex = 0;
			this.hostSurface1.Text = "hostSurface1";
			// 
			// gradientPanel1
			// 
			this.gradientPanel1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
				this.listBox_customers,
				this.label_lastName,
				this.label_firstName,
				this.label_address1,
				this.label_address2,
				this.label_postalCode,
				this.label_city,
				this.label_function,
				this.pictureBox_picture,
				this.checkbox_private});
			this.gradientPanel1.Text = "gradientPanel1";
			// 
			// listBox_customers: every widget below shares the form's BindingContext, so they all
			// follow the one CurrencyManager that the list box moves.
			// 
			this.listBox_customers.BindingContext = this.BindingContext;
			this.listBox_customers.DataSource = this.customers;
			this.listBox_customers.Location = new Point(10, 10);
			this.listBox_customers.Size = new Size(150, 220);
			this.listBox_customers.TabIndex = 0;
			// 
			// label_lastName
			// 
			this.label_lastName.BindingContext = this.BindingContext;
			this.label_lastName.DataBindings.Add("Text", this.customers, "LastName");
			this.label_lastName.Location = new Point(170, 10);
			this.label_lastName.Size = new Size(130, 20);
			// 
			// label_firstName
			// 
			this.label_firstName.BindingContext = this.BindingContext;
			this.label_firstName.DataBindings.Add("Text", this.customers, "FirstName");
			this.label_firstName.Location = new Point(170, 35);
			this.label_firstName.Size = new Size(130, 20);
			// 
			// label_address1
			// 
			this.label_address1.BindingContext = this.BindingContext;
			this.label_address1.DataBindings.Add("Text", this.customers, "Address1");
			this.label_address1.Location = new Point(170, 60);
			this.label_address1.Size = new Size(210, 20);
			// 
			// label_address2
			// 
			this.label_address2.BindingContext = this.BindingContext;
			this.label_address2.DataBindings.Add("Text", this.customers, "Address2");
			this.label_address2.Location = new Point(170, 85);
			this.label_address2.Size = new Size(210, 20);
			// 
			// label_postalCode
			// 
			this.label_postalCode.BindingContext = this.BindingContext;
			this.label_postalCode.DataBindings.Add("Text", this.customers, "PostalCode");
			this.label_postalCode.Location = new Point(170, 110);
			this.label_postalCode.Size = new Size(60, 20);
			// 
			// label_city
			// 
			this.label_city.BindingContext = this.BindingContext;
			this.label_city.DataBindings.Add("Text", this.customers, "City");
			this.label_city.Location = new Point(235, 110);
			this.label_city.Size = new Size(145, 20);
			// 
			// label_function
			// 
			this.label_function.BindingContext = this.BindingContext;
			this.label_function.DataBindings.Add("Text", this.customers, "CustomerFunction");
			this.label_function.Location = new Point(170, 135);
			this.label_function.Size = new Size(210, 20);
			// 
			// pictureBox_picture
			// 
			this.pictureBox_picture.BindingContext = this.BindingContext;
			this.pictureBox_picture.DataBindings.Add("Image", this.customers, "Picture");
			this.pictureBox_picture.Location = new Point(310, 10);
			this.pictureBox_picture.Size = new Size(70, 45);
			// 
			// checkbox_private
			// 
			this.checkbox_private.BindingContext = this.BindingContext;
			this.checkbox_private.DataBindings.Add("Checked", this.customers, "PrivateCustomer");
			this.checkbox_private.Location = new Point(170, 160);
			this.checkbox_private.Size = new Size(210, 20);
			this.checkbox_private.TabIndex = 1;
			this.checkbox_private.Text = "Private customer";
			// 
			// FormWidgets
			// 
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.ClientSize = new Size(400, 269);
			this.Controls.Add(this.hostSurface1);
			this.Name = "FormWidgets";
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "Widgets";
			this.TitleBarBounds = new Rectangle(0, 0, 400, 25);
			((System.ComponentModel.ISupportInitialize)(this.hostSurface1)).EndInit();
			this.ResumeLayout(false);
		}
	}
}
