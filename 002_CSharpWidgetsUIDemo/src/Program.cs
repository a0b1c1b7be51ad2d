using System;
using System.Windows.Forms;

namespace CSharpWidgetsUIDemo
{
	static class Program
	{
		/// <summary>
		/// The demo's start: FormMain, which opens the other screens.
		/// </summary>
		[STAThread]
		static void Main()
		{
			Application.Run(new FormMain());
		}
	}
}
