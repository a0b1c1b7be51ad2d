/*
 * Main menu whose buttons open the ribbon or widgets demo modally or end the application.
 */
using System;
using System.Windows.Forms;

namespace CSharpWidgetsUIDemo {
	public partial class FormMain : Dalletro.Forms.DalletroForm.DalletroForm {
		public FormMain() {
			InitializeComponent();
		}

		private void button_exit_Click(object sender, EventArgs e) {
			Application.Exit();
		}
		
		private void button_ribbon_Click(object sender, EventArgs e) {
			// ShowDialog blocks until the dialog closes, and then the using block disposes the
			// form.
			using (Form form = new FormRibbon())
				form.ShowDialog();
		}

		private void button_widgets_Click(object sender, EventArgs e) {
			using (Form form = new FormWidgets())
				form.ShowDialog();
		}
	}
}
