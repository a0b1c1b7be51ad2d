using Dalletro.Forms.Widgets;
using Dalletro.Forms.Widgets.Widgets;
using System.Windows.Forms;
using System.Drawing;
namespace CSharpWidgetsUIDemo
{
	public partial class FormMain :
		Dalletro.Forms.DalletroForm.DalletroForm
	{
		private System.ComponentModel.IContainer components = null;
		private HostSurface hostSurface1;
		private GradientPanel gradientPanel1;
		private InfoPanel infoPanel1;
		private Dalletro.Forms.Widgets.Widgets.Button button_ribbon;
		private Dalletro.Forms.Widgets.Widgets.Button button_widgets;
		private Dalletro.Forms.Widgets.Widgets.Button button_exit;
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
			this.hostSurface1 = new Dalletro.Forms.Widgets.HostSurface();
			this.gradientPanel1 = new Dalletro.Forms.Widgets.Widgets.GradientPanel();
			this.infoPanel1 = new Dalletro.Forms.Widgets.Widgets.InfoPanel();
			this.button_ribbon = new Dalletro.Forms.Widgets.Widgets.Button();
			this.button_widgets = new Dalletro.Forms.Widgets.Widgets.Button();
			this.button_exit = new Dalletro.Forms.Widgets.Widgets.Button();
			((System.ComponentModel.ISupportInitialize)(this.hostSurface1)).BeginInit();
			this.SuspendLayout();
			// 
			// hostSurface1
			// 
			this.hostSurface1.Dock = DockStyle.Fill;
			this.hostSurface1.Location = new Point(3, 25);
			this.hostSurface1.MainContainer = this.gradientPanel1;
			this.hostSurface1.Name = "hostSurface1";
			this.hostSurface1.Size = new Size(222, 191);
			this.hostSurface1.TabIndex = 0;
			this.hostSurface1.Text = "hostSurface1";
			// 
			// gradientPanel1
			// 
			this.gradientPanel1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
				this.infoPanel1,
				this.button_ribbon,
				this.button_widgets,
				this.button_exit});
			this.gradientPanel1.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
			this.gradientPanel1.ForeColor = Color.Empty;
			this.gradientPanel1.Text = "gradientPanel1";
			// 
			// infoPanel1
			// 
			this.infoPanel1.Dock = DockStyle.Top;
			this.infoPanel1.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
			this.infoPanel1.ForeColor = Color.Empty;
			this.infoPanel1.Location = new Point(0, 0);
			this.infoPanel1.Margin = new Padding(10);
			this.infoPanel1.Size = new Size(222, 51);
			this.infoPanel1.TabIndex = 0;
			this.infoPanel1.Text = "Click on one of the above \r\nbuttons to start the demo.";
			// 
			// button_ribbon
			// 
			this.button_ribbon.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
			this.button_ribbon.ForeColor = Color.Empty;
			this.button_ribbon.Location = new Point(10, 68);
			this.button_ribbon.Size = new Size(201, 28);
			this.button_ribbon.TabIndex = 1;
			this.button_ribbon.Text = "Ribbon demo";
			this.button_ribbon.Click += new Dalletro.Forms.Widgets.Widgets.WidgetBase.ClickEventHandler(this.button_ribbon_Click);
			// 
			// button_widgets
			// 
			this.button_widgets.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
			this.button_widgets.ForeColor = Color.Empty;
			this.button_widgets.Location = new Point(10, 108);
			this.button_widgets.Size = new Size(201, 28);
			this.button_widgets.TabIndex = 1;
			this.button_widgets.Text = "Widgets demo";
			this.button_widgets.Click += new Dalletro.Forms.Widgets.Widgets.WidgetBase.ClickEventHandler(this.button_widgets_Click);
			// 
			// button_exit
			// 
			this.button_exit.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
			this.button_exit.ForeColor = Color.Empty;
			this.button_exit.Location = new Point(11, 148);
			this.button_exit.Size = new Size(201, 28);
			this.button_exit.TabIndex = 1;
			this.button_exit.Text = "Exit demo";
			this.button_exit.Click += new Dalletro.Forms.Widgets.Widgets.WidgetBase.ClickEventHandler(this.button_exit_Click);
			// 
			// FormMain
			// 
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.ClientSize = new Size(228, 219);
			this.Controls.Add(this.hostSurface1);
			this.ExtendedText = "#WidgetsUI";
			this.Name = "FormMain";
			this.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Main";
			this.TitleBarBounds = new Rectangle(0, 0, 228, 25);
			((System.ComponentModel.ISupportInitialize)(this.hostSurface1)).EndInit();
			this.ResumeLayout(false);
		}
	}
}
