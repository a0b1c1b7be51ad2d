/*
 * Fills the application menu's recent documents on load. It also starts a background worker that
 * collects the installed font families that support the regular style. When the worker finishes,
 * that list becomes the font combo box's data source, and each entry is owner-drawn in its own
 * typeface. The skin menu items swap the renderer's color table, and the track bar drives the
 * status bar's percentage label and progress bar.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using Dalletro.Forms.Widgets.Widgets;
using Dalletro.Forms.Widgets.Widgets.Ribbon;
using Dalletro.Forms.Widgets.Rendering;

namespace CSharpWidgetsUIDemo
{
    public partial class FormRibbon:Dalletro.Forms.DalletroForm.DalletroForm
    {
        /// <summary>
        /// Built in DoWork and handed to the combo box only in RunWorkerCompleted, so the box never
        /// sees a partly filled list.
        /// </summary>
        private List<FontFamily> oFonts;

        public FormRibbon()
        {
            InitializeComponent();
        }

        private void FormRibbon_Load(object sender, EventArgs e)
        {
			applicationMenu1.RecentDocuments.Add(new RecentDocument("c:\\template.ext"));
			applicationMenu1.RecentDocuments.Add(new RecentDocument("c:\\my document1.ext"));
			applicationMenu1.RecentDocuments.Add(new RecentDocument("c:\\my document2.ext"));

            backgroundWorker_Fonts.RunWorkerAsync();
        }

        private void ribbonComboBox_Fonts_DrawListItem(DrawListItemEventArgs oArgs)
        {
			if (oArgs != null)
			{
				// Items are FontFamily objects from oFonts; each is drawn with a 12-point font
				// that is disposed after drawing.
				using (Font oFont = new Font((FontFamily)oArgs.Item, 12))
				{
					TextRenderer.DrawText(oArgs.Graphics, ((FontFamily)oArgs.Item).Name, oFont, oArgs.ItemBounds, Color.Black, TextFormatFlags.PreserveGraphicsTranslateTransform | TextFormatFlags.PreserveGraphicsClipping);
				}
			}
        }

        /// <summary>
        /// The cast requires the active renderer to be a Trendy instance.
        /// </summary>
        private void menuItem_BlueSkin_Click(object sender, EventArgs e)
        {
			((Trendy)ToolkitManager.GetInstance().Renderer).ColorTable = new TrendyBlueColorTable();
        }

        private void menuItem_BlackSkin_Click(object sender, System.EventArgs e)
        {
            ((Trendy)ToolkitManager.GetInstance().Renderer).ColorTable = new TrendyBlackColorTable();
        }

        private void backgroundWorker_Fonts_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
			ribbonComboBox_Fonts.DataSource = oFonts;
        }

        private void backgroundWorker_Fonts_DoWork(object sender, DoWorkEventArgs e)
        {
			System.Drawing.Text.InstalledFontCollection oFontFamilies = new System.Drawing.Text.InstalledFontCollection();
            oFonts = new List<FontFamily>();

			foreach (FontFamily oFamily in oFontFamilies.Families)
			{
				if (oFamily.IsStyleAvailable(FontStyle.Regular))
				{
					oFonts.Add(oFamily);
				}
			}
        }

        private void trackBar1_ValueChanged(object sender)
        {
			// A track value of 50 gives the text "50 %" and sets the progress bar to 50.
			label_progress.Text = trackBar1.Value.ToString() + " %";

			progressBar_status.Value = trackBar1.Value;
        }
    }
}
