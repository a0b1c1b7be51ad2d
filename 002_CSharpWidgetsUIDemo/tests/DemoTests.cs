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
using Dalletro.Forms.Widgets.Widgets.Ribbon;
using Xunit;
using Label = Dalletro.Forms.Widgets.Widgets.Label;
using ListBox = Dalletro.Forms.Widgets.Widgets.ListBox;
using StatusBar = Dalletro.Forms.Widgets.Widgets.StatusBar;
using VScrollBar = Dalletro.Forms.Widgets.Widgets.VScrollBar;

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
					// A box whose window is not made yet, or already gone, is answered on a later tick.
					if (oForm.GetType().FullName.Contains("MessageBox") && oForm.IsHandleCreated)
						try { oForm.BeginInvoke(new MethodInvoker(() => oForm.DialogResult = DialogResult.No)); }
						catch (InvalidOperationException) { }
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

		/// <summary>The form's handler as a delegate, as its InitializeComponent subscribes it.</summary>
		public static T Handler<T>(object o, string sHandler) where T : class
		{
			return Delegate.CreateDelegate(typeof(T), o, o.GetType().GetMethod(sHandler, BindingFlags.NonPublic | BindingFlags.Instance)) as T;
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
		public void StartPassesLicenceCheckThenStopsAtHiddenString()
		{
			// Program.Main as the runtime starts it: the licence prompts are answered No, then
			// FormMain.InitializeComponent changes a nested widget on the live surface.
			var e = Assert.Throws<TargetInvocationException>(() => typeof(FormMain).Assembly.EntryPoint.Invoke(null, null));
			Assert.IsType<MissingMemberException>(e.InnerException);
			Assert.Contains("WidgetBase.get_BoundsInSurface", e.InnerException.StackTrace);
			Assert.Contains("FormMain.InitializeComponent", e.InnerException.StackTrace);
		}

		[Fact]
		public void RibbonButtonOpensFormRibbonWhichStopsWhenTheRibbonTakesItsTabBar()
		{
			// FormRibbon's surfaces pass the licence check; then InitializeComponent gives the
			// ribbon, already on its live DalletroRibbon, its tab bar: the tab bar rebuilds its tab
			// buttons and repaints, which needs its surface bounds (hidden string).
			FormMain oMain = DemoHost.Behind<FormMain>();
			var e = Assert.Throws<MissingMemberException>(() => DemoHost.Raise(oMain, "button_ribbon_Click", oMain, EventArgs.Empty));
			Assert.Contains("WidgetBase.get_BoundsInSurface", e.StackTrace);
			Assert.Contains("RibbonTabBar.RefreshButtonCollection", e.StackTrace);
			Assert.Contains("Ribbon.set_TabBar", e.StackTrace);
			Assert.Contains("FormRibbon.InitializeComponent", e.StackTrace);
			Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), f => f is FormRibbon);
		}

		[Fact]
		public void WidgetsButtonOpensFormWidgetsWhichStopsAtHiddenString()
		{
			FormMain oMain = DemoHost.Behind<FormMain>();
			var e = Assert.Throws<MissingMemberException>(() => DemoHost.Raise(oMain, "button_widgets_Click", oMain, EventArgs.Empty));
			Assert.Contains("FormWidgets.InitializeComponent", e.StackTrace);
			Assert.Contains("WidgetBase.get_BoundsInSurface", e.StackTrace);
		}

		[Fact]
		public void CustomersFollowTheListThroughDataBindingBehindTheSurface()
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
		public void ExitButtonEndsTheApplication()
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
		public void LoadPutsThreeRecentDocumentsInTheApplicationMenu()
		{
			// FormRibbon's application menu (Options, Exit, four items, 355x216) and its worker.
			FormRibbon oRibbon = DemoHost.Behind<FormRibbon>();
			var oMenu = new ApplicationMenu { Font = new Font("Microsoft Sans Serif", 8.25F), LayoutType = StackLayoutType.Vertical, Location = new Point(1, 1), Size = new Size(355, 216) };
			var oOptions = new Dalletro.Forms.Widgets.Widgets.Button { Text = "Options", Size = new Size(70, 20) };
			var oExit = new Dalletro.Forms.Widgets.Widgets.Button { Text = "Exit", Size = new Size(70, 20) };
			oMenu.Children.AddRange(new WidgetBase[] { oOptions, oExit, new ApplicationMenuItem { Text = " New" }, new ApplicationMenuItem { Text = " Open" }, new ApplicationMenuItem { Text = " Save" }, new ApplicationMenuItem { Text = " Print" } });
			oMenu.OptionButton = oOptions;
			oMenu.ExitButton = oExit;
			DemoHost.Set(oRibbon, "applicationMenu1", oMenu);
			DemoHost.Set(oRibbon, "backgroundWorker_Fonts", new BackgroundWorker());
			DemoHost.Raise(oRibbon, "FormRibbon_Load", oRibbon, EventArgs.Empty);

			DemoHost.LayOut(oMenu);
			var oList = oMenu.Children.Cast<WidgetBase>().OfType<RecentDocumentsList>().Single();
			DemoHost.LayOut(oList);
			var oItems = oList.Children.Cast<WidgetBase>().OfType<RecentDocItem>().ToArray();
			Assert.Equal(new[] { "c:\\template.ext", "c:\\my document1.ext", "c:\\my document2.ext" }, oItems.Select(i => i.Text));
			Assert.All(oItems, i => Assert.True(i.Visible && i.Top >= 0 && i.Bounds.Bottom <= oList.Height));
		}

		[Fact]
		public void FontWorkerBindsOnlyRegularFamiliesToTheFontCombo()
		{
			// FormRibbon's font combo and worker, joined as its InitializeComponent joins them; the
			// load starts the worker.
			FormRibbon oRibbon = DemoHost.Behind<FormRibbon>();
			var oCombo = new RibbonComboBox { DrawMode = ListBoxDrawMode.OwnerDraw, DropDownSize = new Size(120, 200), DropDownStyle = ComboBoxStyle.DropDownList, Size = new Size(120, 23) };
			var oWorker = new BackgroundWorker();
			oWorker.DoWork += DemoHost.Handler<DoWorkEventHandler>(oRibbon, "backgroundWorker_Fonts_DoWork");
			oWorker.RunWorkerCompleted += DemoHost.Handler<RunWorkerCompletedEventHandler>(oRibbon, "backgroundWorker_Fonts_RunWorkerCompleted");
			var oDone = new System.Threading.ManualResetEvent(false);
			oWorker.RunWorkerCompleted += (s, e) => oDone.Set();
			DemoHost.Set(oRibbon, "ribbonComboBox_Fonts", oCombo);
			DemoHost.Set(oRibbon, "backgroundWorker_Fonts", oWorker);
			DemoHost.Set(oRibbon, "applicationMenu1", new ApplicationMenu());
			DemoHost.Raise(oRibbon, "FormRibbon_Load", oRibbon, EventArgs.Empty);
			Assert.True(oDone.WaitOne(30000));

			var oExpected = new System.Drawing.Text.InstalledFontCollection().Families.Where(f => f.IsStyleAvailable(FontStyle.Regular)).Select(f => f.Name).ToArray();
			Assert.NotEmpty(oExpected);
			Assert.Equal(oExpected, ((System.Collections.Generic.List<FontFamily>)oCombo.DataSource).Select(f => f.Name));
			// The drop-down list is bound to them: its scroll range counts the bound rows.
			var oList = (ListBox)DemoHost.Get(oCombo, "oListBox");
			Assert.Equal(oExpected.Length, oList.Children.Cast<WidgetBase>().OfType<VScrollBar>().Single().Maximum);
		}

		[Fact]
		public void FontComboRaisesDrawListItemAndEachFontIsDrawnInItsOwnFace()
		{
			FormRibbon oRibbon = DemoHost.Behind<FormRibbon>();
			var oCombo = new RibbonComboBox { DrawMode = ListBoxDrawMode.OwnerDraw, DropDownSize = new Size(120, 200), DropDownStyle = ComboBoxStyle.DropDownList };
			oCombo.DrawListItem += DemoHost.Handler<Dalletro.Forms.Widgets.Widgets.ComboBox.DrawListItemEventHandler>(oRibbon, "ribbonComboBox_Fonts_DrawListItem");
			var oDrawn = new System.Collections.Generic.List<DrawListItemEventArgs>();
			oCombo.DrawListItem += a => oDrawn.Add(a);
			var oFamilies = new System.Collections.Generic.List<FontFamily> { FontFamily.GenericMonospace, FontFamily.GenericSerif, FontFamily.GenericSansSerif };
			oCombo.DataSource = oFamilies;

			// The drop-down list as its popup holds it. Its paint stops at its scroll bar's surface
			// bounds (hidden string); the rows are its foreground, which the paint draws next.
			var oList = (ListBox)DemoHost.Get(oCombo, "oListBox");
			oList.Size = oCombo.DropDownSize;
			DemoHost.LayOut(oList);
			using (var oBitmap = new Bitmap(120, 200))
			using (Graphics g = Graphics.FromImage(oBitmap))
			{
				var oArgs = new PaintWidgetArgs(g, new Rectangle(0, 0, 120, 200), ToolkitManager.GetInstance().Renderer);
				Assert.Contains("get_BoundsInSurface", Assert.Throws<MissingMemberException>(() => DemoHost.Raise(oList, "OnPaint", oArgs)).StackTrace);
				using (var oExpected = (Bitmap)oBitmap.Clone())
				using (Graphics gExpected = Graphics.FromImage(oExpected))
				{
					DemoHost.Raise(oList, "OnDrawForeground", oArgs);
					Assert.Equal(oFamilies, oDrawn.Select(a => a.Item));
					Assert.Equal(new[] { 1, 19, 37 }, oDrawn.Select(a => a.ItemBounds.Top));
					// Each row holds its family's name set in that family at 12 points.
					foreach (var a in oDrawn)
						using (var oFont = new Font((FontFamily)a.Item, 12))
							TextRenderer.DrawText(gExpected, ((FontFamily)a.Item).Name, oFont, a.ItemBounds, Color.Black, TextFormatFlags.PreserveGraphicsTranslateTransform | TextFormatFlags.PreserveGraphicsClipping);
					Assert.True(Enumerable.Range(0, 120 * 200).All(i => oBitmap.GetPixel(i % 120, i / 120) == oExpected.GetPixel(i % 120, i / 120)));
					Assert.Contains(Enumerable.Range(0, 120 * 18).Select(i => oBitmap.GetPixel(i % 120, 1 + i / 120)), c => c.R < 128);
				}
			}
		}

		[Fact]
		public void ThemeMenuSwitchesTrendyColourTableAndRepaints()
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
		public void ZoomSliderSetsLabelAndProgressBar()
		{
			// FormRibbon's status bar: progress bar, then the "NN %" label and the slider at the
			// right, joined to the form's handler as its InitializeComponent joins them.
			FormRibbon oRibbon = DemoHost.Behind<FormRibbon>();
			var oProgress = new Dalletro.Forms.Widgets.Widgets.ProgressBar { Margin = new Padding(2), Size = new Size(120, 16), ShowPercentage = true };
			var oLabel = new Label { Size = new Size(34, 17), Text = "50 %" };
			var oTrackBar = new Dalletro.Forms.Widgets.Widgets.TrackBar { Padding = new Padding(0), Size = new Size(140, 18) };
			oTrackBar.ValueChanged += DemoHost.Handler<Dalletro.Forms.Widgets.Widgets.TrackBar.ValueChangedEventHandler>(oRibbon, "trackBar1_ValueChanged");
			var oStatusBar = new StatusBar { ShowGrip = true, WidgetsInExtension = 2, Size = new Size(731, 22) };
			oStatusBar.Children.AddRange(new WidgetBase[] { oProgress, oLabel, oTrackBar });
			DemoHost.Set(oRibbon, "trackBar1", oTrackBar);
			DemoHost.Set(oRibbon, "label_progress", oLabel);
			DemoHost.Set(oRibbon, "progressBar_status", oProgress);
			DemoHost.LayOut(oStatusBar);
			DemoHost.LayOut(oTrackBar);

			// The + button is the slider's last 16 px; a click steps by 10.
			int y = oTrackBar.Top + 9;
			DemoHost.Friend(oStatusBar, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, oTrackBar.Bounds.Right - 8, y, 0));
			DemoHost.Friend(oStatusBar, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, oTrackBar.Bounds.Right - 8, y, 0));
			Assert.Equal("60 %", oLabel.Text);
			Assert.Equal(60, oProgress.Value);
			// A drag from a quarter of the line (16 px in, 108 px long) past its right end.
			DemoHost.Friend(oStatusBar, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, oTrackBar.Left + 16 + 27, y, 0));
			Assert.Equal("25 %", oLabel.Text);
			DemoHost.Friend(oStatusBar, "OnMouseMove", new MouseEventArgs(MouseButtons.Left, 1, oTrackBar.Bounds.Right + 50, y, 0));
			DemoHost.Friend(oStatusBar, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, oTrackBar.Bounds.Right + 50, y, 0));
			Assert.Equal("100 %", oLabel.Text);
			Assert.Equal(100, oProgress.Value);
		}

		[Fact]
		public void RibbonShowcaseReadsItsImagesAndTooltipsFromItsResources()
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
