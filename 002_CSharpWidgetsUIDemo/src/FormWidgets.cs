/*
 * Constructs the form whose labels, picture and checkbox follow the customer selected in its list.
 */
using System;
using System.Windows.Forms;

namespace CSharpWidgetsUIDemo {
	public partial class FormWidgets : Dalletro.Forms.DalletroForm.DalletroForm {
		public FormWidgets() {
			InitializeComponent();
		}
	}
}
