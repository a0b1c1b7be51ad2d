using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Dalletro.Forms.Widgets;
using Dalletro.Forms.Widgets.Rendering;
using Dalletro.Forms.Widgets.Widgets;
using Xunit;
using Label = Dalletro.Forms.Widgets.Widgets.Label;
using ListBox = Dalletro.Forms.Widgets.Widgets.ListBox;

namespace CSharpWidgetsUIDemo.Tests
{
	/// <summary>
	/// What the demo tests share: a user who answers the licence prompts No, and the demo's own
	/// handlers reached on a form whose InitializeComponent stops at the hidden string.
	/// </summary>
	static class DemoHost
	{
		static System.Threading.Timer oAnswerer;

		/// <summary>Closes every message box that opens, as a user clicking No (or OK) would.</summary>
		public static void AnswerPromptsNo()
		{
			if (oAnswerer != null) return;
			oAnswerer = new System.Threading.Timer(_ => {
				foreach (Form oForm in Application.OpenForms.Cast<Form>().ToArray())
					if (oForm.GetType().FullName.Contains("MessageBox"))
						oForm.BeginInvoke(new MethodInvoker(() => oForm.DialogResult = DialogResult.No));
			}, null, 200, 200);
		}

		/// <summary>
		/// The form's object without its InitializeComponent (which the hidden string stops), so
		/// that its handlers, which read only the fields a test gives them, can run.
		/// </summary>
		public static T Behind<T>()
		{
			object o = FormatterServices.GetUninitializedObject(typeof(T));
			GC.SuppressFinalize(o);
			return (T)o;
		}

		public static void Set(object o, string sField, object oValue)
		{
			o.GetType().GetField(sField, BindingFlags.NonPublic | BindingFlags.Instance).SetValue(o, oValue);
		}

		public static object Get(object o, string sField)
		{
			return o.GetType().GetField(sField, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o);
		}

		/// <summary>Runs a handler as its event would; what it throws comes out unwrapped.</summary>
		public static void Raise(object o, string sHandler, params object[] aArgs)
		{
			try { o.GetType().GetMethod(sHandler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(o, aArgs); }
			catch (TargetInvocationException e) { System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.InnerException).Throw(); }
		}

		/// <summary>Runs a widget's own layout, as its first paint would before drawing.</summary>
		public static void LayOut(WidgetBase oWidget)
		{
			using (var oBitmap = new Bitmap(1, 1))
			using (Graphics g = Graphics.FromImage(oBitmap))
				Friend(oWidget, "InternalLayout", g);
		}

		public static void Friend(object o, string sMethod, params object[] aArgs)
		{
			o.GetType().GetMethod(sMethod, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).Invoke(o, aArgs);
		}
	}

	public class DemoTests
	{
		public DemoTests() { DemoHost.AnswerPromptsNo(); }

		[Fact]
		public void A1_StartPassesLicenceCheckThenStopsAtHiddenString()
		{
			// Program.Main as the runtime starts it: the licence prompts are answered No, then
			// FormMain.InitializeComponent changes a nested widget on the live surface.
			var e = Assert.Throws<TargetInvocationException>(() => typeof(FormMain).Assembly.EntryPoint.Invoke(null, null));
			Assert.IsType<MissingMemberException>(e.InnerException);
			Assert.Contains("WidgetBase.get_BoundsInSurface", e.InnerException.StackTrace);
			Assert.Contains("FormMain.InitializeComponent", e.InnerException.StackTrace);
		}

		[Fact]
		public void A2_RibbonButtonOpensFormRibbonWhichStopsInItsInitializeComponent()
		{
			FormMain oMain = DemoHost.Behind<FormMain>();
			Exception e = Record.Exception(() => DemoHost.Raise(oMain, "button_ribbon_Click", oMain, EventArgs.Empty));
			Assert.NotNull(e);
			Assert.Contains("FormRibbon.InitializeComponent", e.StackTrace);
			Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), f => f is FormRibbon);
		}

		[Fact]
		public void A3_WidgetsButtonOpensFormWidgetsWhichStopsAtHiddenString()
		{
			FormMain oMain = DemoHost.Behind<FormMain>();
			var e = Assert.Throws<MissingMemberException>(() => DemoHost.Raise(oMain, "button_widgets_Click", oMain, EventArgs.Empty));
			Assert.Contains("FormWidgets.InitializeComponent", e.StackTrace);
			Assert.Contains("WidgetBase.get_BoundsInSurface", e.StackTrace);
		}

		[Fact]
		public void A3_CustomersFollowTheListThroughDataBindingBehindTheSurface()
		{
			// FormWidgets' widgets joined as its InitializeComponent joins them, without the
			// HostSurface that the hidden string stops.
			var oCustomers = new CustomerCollection();
			var oContext = new BindingContext();
			var oList = new ListBox { BindingContext = oContext, DataSource = oCustomers };
			var oCity = new Label { BindingContext = oContext };
			oCity.DataBindings.Add("Text", oCustomers, "City");
			var oPicture = new Dalletro.Forms.Widgets.Widgets.PictureBox { BindingContext = oContext };
			oPicture.DataBindings.Add("Image", oCustomers, "Picture");
			var oPrivate = new Checkbox { BindingContext = oContext };
			oPrivate.DataBindings.Add("Checked", oCustomers, "PrivateCustomer");
			var oPanel = new GradientPanel();
			oPanel.Children.AddRange(new WidgetBase[] { oList, oCity, oPicture, oPrivate });
			Assert.Equal("Los Angeles", oCity.Text);

			// A click on the third row, in the panel's coordinates, as FormWidgets places the list.
			oList.Location = new Point(10, 10);
			oList.Size = new Size(150, 220);
			DemoHost.LayOut(oList);
			DemoHost.Friend(oList, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, 20, 10 + 2 * oList.ItemHeight + 5, 0));
			Assert.Equal(2, oList.SelectedIndex);
			Assert.Equal("Philadelphia", oCity.Text);
			Assert.Same(oCustomers[2].Picture, oPicture.Image);
			Assert.False(oPrivate.Checked);
		}

		[Fact]
		public void A4_ExitButtonEndsTheApplication()
		{
			var oForm = new Form();
			oForm.Show();
			bool bClosing = false;
			oForm.FormClosing += (s, e) => bClosing = true;
			FormMain oMain = DemoHost.Behind<FormMain>();
			DemoHost.Raise(oMain, "button_exit_Click", oMain, EventArgs.Empty);
			Assert.True(bClosing);
		}

		[Fact]
		public void A6_FontWorkerKeepsOnlyFamiliesWithRegular()
		{
			FormRibbon oRibbon = DemoHost.Behind<FormRibbon>();
			var oWorker = new BackgroundWorker();
			oWorker.DoWork += (s, e) => DemoHost.Raise(oRibbon, "backgroundWorker_Fonts_DoWork", s, e);
			var oDone = new System.Threading.ManualResetEvent(false);
			oWorker.RunWorkerCompleted += (s, e) => oDone.Set();
			oWorker.RunWorkerAsync();
			Assert.True(oDone.WaitOne(30000));
			var oFonts = (System.Collections.Generic.List<FontFamily>)DemoHost.Get(oRibbon, "oFonts");
			var oExpected = new System.Drawing.Text.InstalledFontCollection().Families.Where(f => f.IsStyleAvailable(FontStyle.Regular)).Select(f => f.Name);
			Assert.NotEmpty(oFonts);
			Assert.Equal(oExpected, oFonts.Select(f => f.Name));
		}

		[Fact]
		public void A7_FontItemIsDrawnInItsOwnFace()
		{
			FormRibbon oRibbon = DemoHost.Behind<FormRibbon>();
			FontFamily oFamily = FontFamily.GenericSansSerif;
			using (var oBitmap = new Bitmap(200, 24))
			using (Graphics g = Graphics.FromImage(oBitmap))
			{
				g.Clear(Color.White);
				DemoHost.Raise(oRibbon, "ribbonComboBox_Fonts_DrawListItem", new DrawListItemEventArgs(oFamily, g, new Rectangle(0, 0, 200, 24)));
				Assert.Contains(Enumerable.Range(0, 200 * 24).Select(i => oBitmap.GetPixel(i % 200, i / 200)), c => c.R < 128);
			}
		}

		[Fact]
		public void A8_ThemeMenuSwitchesTrendyColourTableAndRepaints()
		{
			FormRibbon oRibbon = DemoHost.Behind<FormRibbon>();
			var oTrendy = (Trendy)ToolkitManager.GetInstance().Renderer;
			int iRedraws = 0;
			ToolkitManager.RedrawNeededEventHandler oCount = () => iRedraws++;
			ToolkitManager.GetInstance().RedrawNeeded += oCount;
			try
			{
				DemoHost.Raise(oRibbon, "menuItem_BlackSkin_Click", oRibbon, EventArgs.Empty);
				Assert.IsType<TrendyBlackColorTable>(oTrendy.ColorTable);
				DemoHost.Raise(oRibbon, "menuItem_BlueSkin_Click", oRibbon, EventArgs.Empty);
				Assert.IsType<TrendyBlueColorTable>(oTrendy.ColorTable);
				Assert.Equal(2, iRedraws);
			}
			finally { ToolkitManager.GetInstance().RedrawNeeded -= oCount; }
		}

		[Fact]
		public void A9_ZoomSliderSetsLabelAndProgressBar()
		{
			FormRibbon oRibbon = DemoHost.Behind<FormRibbon>();
			var oTrackBar = new Dalletro.Forms.Widgets.Widgets.TrackBar();
			var oLabel = new Label();
			var oProgress = new Dalletro.Forms.Widgets.Widgets.ProgressBar();
			DemoHost.Set(oRibbon, "trackBar1", oTrackBar);
			DemoHost.Set(oRibbon, "label_progress", oLabel);
			DemoHost.Set(oRibbon, "progressBar_status", oProgress);
			oTrackBar.ValueChanged += s => DemoHost.Raise(oRibbon, "trackBar1_ValueChanged", s);
			oTrackBar.Value = 70;
			Assert.Equal("70 %", oLabel.Text);
			Assert.Equal(70, oProgress.Value);
		}

		[Fact]
		public void A10_RibbonShowcaseReadsItsImagesAndTooltipsFromItsResources()
		{
			var oResources = new ComponentResourceManager(typeof(FormRibbon));
			Assert.IsType<Bitmap>(oResources.GetObject("applicationButton1.Image"));
			Assert.IsType<Bitmap>(oResources.GetObject("statusBarButton2.Image"));
			var oTip = Assert.IsType<SuperToolTipItem>(oResources.GetObject("galleryButton4.ToolTip"));
			Assert.Equal("galleryButton4", oTip.Title);
			Assert.Equal("toolBarButton1", Assert.IsType<SuperToolTipItem>(oResources.GetObject("toolBarButton1.ToolTip")).Title);
		}
	}
}
