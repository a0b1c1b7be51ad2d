namespace CSharpWidgetsUIDemo
{
    partial class FormRibbon
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormRibbon));
            this.dalletroRibbon1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.DalletroRibbon();
            this.ribbon1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon();
            this.applicationButton1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationButton();
            this.applicationMenu1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationMenu();
            this.button1 = new Dalletro.Forms.Widgets.Widgets.Button();
            this.button2 = new Dalletro.Forms.Widgets.Widgets.Button();
            this.applicationMenuItem1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationMenuItem();
            this.applicationMenuItem2 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationMenuItem();
            this.applicationMenuItem3 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationMenuItem();
            this.applicationMenuItem4 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationMenuItem();
            this.ribbonPageSwitcher1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonPageSwitcher();
            this.ribbonGroupContainer1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroupContainer();
            this.ribbonGroup1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroup();
            this.showDialogButton1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ShowDialogButton();
            this.ribbonButton1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonButton();
            this.popup3 = new Dalletro.Forms.Widgets.Widgets.Popup();
            this.menuItem5 = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.ribbonStackLayout1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout();
            this.ribbonButton2 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonButton();
            this.ribbonButton3 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonButton();
            this.ribbonButton4 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonButton();
            this.ribbonGroup2 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroup();
            this.showDialogButton2 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ShowDialogButton();
            this.ribbonStackLayout2 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout();
            this.ribbonStackLayout3 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout();
            this.ribbonComboBox_Fonts = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonComboBox();
            this.ribbonComboBox2 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonComboBox();
            this.ribbonStackLayout4 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout();
            this.buttonGroup2 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ButtonGroup();
            this.toolBarButton7 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.toolBarButton8 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.toolBarButton10 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.buttonGroup3 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ButtonGroup();
            this.toolBarButton9 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.popup5 = new Dalletro.Forms.Widgets.Widgets.Popup();
            this.colorPicker1 = new Dalletro.Forms.Widgets.Widgets.ColorPicker();
            this.menuItem9 = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.buttonGroup1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ButtonGroup();
            this.toolBarButton5 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.toolBarButton6 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.ribbonGroup5 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroup();
            this.showDialogButton5 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ShowDialogButton();
            this.ribbonStackLayout9 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout();
            this.checkbox1 = new Dalletro.Forms.Widgets.Widgets.Checkbox();
            this.checkbox2 = new Dalletro.Forms.Widgets.Widgets.Checkbox();
            this.checkbox3 = new Dalletro.Forms.Widgets.Widgets.Checkbox();
            this.ribbonGroup3 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroup();
            this.showDialogButton3 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ShowDialogButton();
            this.ribbonStackLayout6 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout();
            this.ribbonStackLayout7 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout();
            this.buttonGroup4 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ButtonGroup();
            this.toolBarButton11 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.toolBarButton14 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.toolBarButton15 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.toolBarButton16 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.ribbonStackLayout8 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout();
            this.buttonGroup5 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ButtonGroup();
            this.toolBarButton12 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.toolBarButton13 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.buttonGroup6 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ButtonGroup();
            this.toolBarButton17 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.popup4 = new Dalletro.Forms.Widgets.Widgets.Popup();
            this.menuItem7 = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.menuItem8 = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.ribbonGroup4 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroup();
            this.showDialogButton4 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ShowDialogButton();
            this.ribbonGroupGallery1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroupGallery();
            this.menuHeading3 = new Dalletro.Forms.Widgets.Widgets.MenuHeading();
            this.galleryButton1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.GalleryButton();
            this.galleryButton2 = new Dalletro.Forms.Widgets.Widgets.Ribbon.GalleryButton();
            this.galleryButton3 = new Dalletro.Forms.Widgets.Widgets.Ribbon.GalleryButton();
            this.menuHeading4 = new Dalletro.Forms.Widgets.Widgets.MenuHeading();
            this.galleryButton4 = new Dalletro.Forms.Widgets.Widgets.Ribbon.GalleryButton();
            this.galleryButton5 = new Dalletro.Forms.Widgets.Widgets.Ribbon.GalleryButton();
            this.galleryButton6 = new Dalletro.Forms.Widgets.Widgets.Ribbon.GalleryButton();
            this.ribbonGalleryPopup1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGalleryPopup();
            this.menuItem6 = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.ribbonGroupContainer2 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroupContainer();
            this.qat1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.QAT();
            this.toolBarButton2 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.popup6 = new Dalletro.Forms.Widgets.Widgets.Popup();
            this.menuItem10 = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.toolBarButton3 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.qatOptionsButton1 = new Dalletro.Forms.Widgets.Widgets.QATOptionsButton();
            this.popup1 = new Dalletro.Forms.Widgets.Widgets.Popup();
            this.menuHeading1 = new Dalletro.Forms.Widgets.Widgets.MenuHeading();
            this.ribbonActionMenuItem1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonActionMenuItem();
            this.menuSeparator1 = new Dalletro.Forms.Widgets.Widgets.MenuSeparator();
            this.ribbonActionMenuItem2 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonActionMenuItem();
            this.menuHeading2 = new Dalletro.Forms.Widgets.Widgets.MenuHeading();
            this.menuItem1 = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.menuItem2 = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.ribbonTabBar1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonTabBar();
            this.toolBarButton1 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.dalletroStatusBar1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.DalletroStatusBar();
            this.statusBar1 = new Dalletro.Forms.Widgets.Widgets.StatusBar();
            this.toolBarButton4 = new Dalletro.Forms.Widgets.Widgets.ToolBarButton();
            this.popup2 = new Dalletro.Forms.Widgets.Widgets.Popup();
            this.menuItem_BlueSkin = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.menuItem_BlackSkin = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.toolBarSeparator1 = new Dalletro.Forms.Widgets.Widgets.ToolBarSeparator();
            this.label2 = new Dalletro.Forms.Widgets.Widgets.Label();
            this.progressBar_status = new Dalletro.Forms.Widgets.Widgets.ProgressBar();
            this.toolBarSeparator2 = new Dalletro.Forms.Widgets.Widgets.ToolBarSeparator();
            this.hyperlink_dalletro = new Dalletro.Forms.Widgets.Widgets.Hyperlink();
            this.statusBarButtonGroup1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.StatusBarButtonGroup();
            this.statusBarButton1 = new Dalletro.Forms.Widgets.Widgets.Ribbon.StatusBarButton();
            this.statusBarButton2 = new Dalletro.Forms.Widgets.Widgets.Ribbon.StatusBarButton();
            this.trackBar1 = new Dalletro.Forms.Widgets.Widgets.TrackBar();
            this.applicationMenuItem5 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationMenuItem();
            this.applicationMenuItem6 = new Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationMenuItem();
            this.backgroundWorker_Fonts = new System.ComponentModel.BackgroundWorker();
            this.hostSurface1 = new Dalletro.Forms.Widgets.HostSurface();
            this.gradientPanel1 = new Dalletro.Forms.Widgets.Widgets.GradientPanel();
            this.panelWithShadows1 = new Dalletro.Forms.Widgets.Widgets.PanelWithShadows();
            this.popup7 = new Dalletro.Forms.Widgets.Widgets.Popup();
            this.menuItem3 = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.menuItem4 = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.menuItem11 = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.popup8 = new Dalletro.Forms.Widgets.Widgets.Popup();
            this.menuItem12 = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.menuItem13 = new Dalletro.Forms.Widgets.Widgets.MenuItem();
            this.menuHeading5 = new Dalletro.Forms.Widgets.Widgets.MenuHeading();
            this.label_progress = new Dalletro.Forms.Widgets.Widgets.Label();
            ((System.ComponentModel.ISupportInitialize)(this.dalletroRibbon1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dalletroStatusBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.hostSurface1)).BeginInit();
            this.SuspendLayout();
            // 
            // dalletroRibbon1
            // 
            this.dalletroRibbon1.Location = new System.Drawing.Point(3, 3);
            this.dalletroRibbon1.MainContainer = this.ribbon1;
            this.dalletroRibbon1.Name = "dalletroRibbon1";
            this.dalletroRibbon1.Size = new System.Drawing.Size(731, 140);
            this.dalletroRibbon1.TabIndex = 0;
            this.dalletroRibbon1.Text = "dalletroRibbon1";
            // 
            // ribbon1
            // 
            this.ribbon1.AppButton = this.applicationButton1;
            this.ribbon1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.ribbonPageSwitcher1,
            this.applicationButton1,
            this.qat1,
            this.qatOptionsButton1,
            this.ribbonTabBar1,
            this.toolBarButton1});
            this.ribbon1.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbon1.ForeColor = System.Drawing.Color.Empty;
            this.ribbon1.HelpButton = this.toolBarButton1;
            this.ribbon1.IsFormActive = true;
            this.ribbon1.Padding = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.ribbon1.PageSwitcher = this.ribbonPageSwitcher1;
            this.ribbon1.Qat = this.qat1;
            this.ribbon1.QatOptionButton = this.qatOptionsButton1;
            this.ribbon1.TabBar = this.ribbonTabBar1;
            this.ribbon1.Text = "ribbon1";
            // 
            // applicationButton1
            // 
            this.applicationButton1.ApplicationMenu = this.applicationMenu1;
            this.applicationButton1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.applicationButton1.ForeColor = System.Drawing.Color.Empty;
            this.applicationButton1.Image = ((System.Drawing.Bitmap)(resources.GetObject("applicationButton1.Image")));
            this.applicationButton1.QuickAccessKey = "A";
            this.applicationButton1.Size = new System.Drawing.Size(43, 43);
            // 
            // applicationMenu1
            // 
            this.applicationMenu1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.button1,
            this.button2,
            this.applicationMenuItem1,
            this.applicationMenuItem2,
            this.applicationMenuItem3,
            this.applicationMenuItem4});
            this.applicationMenu1.ExitButton = this.button2;
            this.applicationMenu1.ForeColor = System.Drawing.Color.Empty;
            this.applicationMenu1.LayoutType = Dalletro.Forms.Widgets.Widgets.StackLayoutType.Vertical;
            this.applicationMenu1.Location = new System.Drawing.Point(1, 1);
            this.applicationMenu1.OptionButton = this.button1;
            this.applicationMenu1.ResizableWidget = null;
            this.applicationMenu1.ShowBorder = false;
            this.applicationMenu1.Size = new System.Drawing.Size(355, 216);
            this.applicationMenu1.Text = "applicationMenu1";
            // 
            // button1
            // 
            this.button1.ForeColor = System.Drawing.Color.Empty;
            this.button1.Size = new System.Drawing.Size(70, 20);
            this.button1.Text = "Options";
            // 
            // button2
            // 
            this.button2.ForeColor = System.Drawing.Color.Empty;
            this.button2.Size = new System.Drawing.Size(70, 20);
            this.button2.Text = "Exit";
            // 
            // applicationMenuItem1
            // 
            this.applicationMenuItem1.Description = null;
            this.applicationMenuItem1.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.applicationMenuItem1.ForeColor = System.Drawing.Color.Empty;
            this.applicationMenuItem1.Image = ((System.Drawing.Bitmap)(resources.GetObject("applicationMenuItem1.Image")));
            this.applicationMenuItem1.Size = new System.Drawing.Size(93, 38);
            this.applicationMenuItem1.TabIndex = 0;
            this.applicationMenuItem1.Text = " New";
            // 
            // applicationMenuItem2
            // 
            this.applicationMenuItem2.Description = null;
            this.applicationMenuItem2.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.applicationMenuItem2.ForeColor = System.Drawing.Color.Empty;
            this.applicationMenuItem2.Image = ((System.Drawing.Bitmap)(resources.GetObject("applicationMenuItem2.Image")));
            this.applicationMenuItem2.Size = new System.Drawing.Size(93, 38);
            this.applicationMenuItem2.TabIndex = 1;
            this.applicationMenuItem2.Text = " Open";
            // 
            // applicationMenuItem3
            // 
            this.applicationMenuItem3.Description = null;
            this.applicationMenuItem3.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.applicationMenuItem3.DropDown = this.popup8;
            this.applicationMenuItem3.ForeColor = System.Drawing.Color.Empty;
            this.applicationMenuItem3.Image = ((System.Drawing.Bitmap)(resources.GetObject("applicationMenuItem3.Image")));
            this.applicationMenuItem3.Size = new System.Drawing.Size(93, 38);
            this.applicationMenuItem3.SplitButtonStyle = Dalletro.Forms.Widgets.Widgets.SplitButtonStyle.Independant;
            this.applicationMenuItem3.TabIndex = 2;
            this.applicationMenuItem3.Text = " Save";
            // 
            // applicationMenuItem4
            // 
            this.applicationMenuItem4.Description = null;
            this.applicationMenuItem4.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.applicationMenuItem4.ForeColor = System.Drawing.Color.Empty;
            this.applicationMenuItem4.Image = ((System.Drawing.Bitmap)(resources.GetObject("applicationMenuItem4.Image")));
            this.applicationMenuItem4.Size = new System.Drawing.Size(93, 38);
            this.applicationMenuItem4.TabIndex = 3;
            this.applicationMenuItem4.Text = " Print";
            // 
            // ribbonPageSwitcher1
            // 
            this.ribbonPageSwitcher1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.ribbonGroupContainer1,
            this.ribbonGroupContainer2});
            this.ribbonPageSwitcher1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonPageSwitcher1.ForeColor = System.Drawing.Color.Empty;
            this.ribbonPageSwitcher1.Padding = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.ribbonPageSwitcher1.Size = new System.Drawing.Size(727, 90);
            // 
            // ribbonGroupContainer1
            // 
            this.ribbonGroupContainer1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.ribbonGroup1,
            this.ribbonGroup2,
            this.ribbonGroup5,
            this.ribbonGroup3,
            this.ribbonGroup4});
            this.ribbonGroupContainer1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonGroupContainer1.ForeColor = System.Drawing.Color.Empty;
            this.ribbonGroupContainer1.ItemSpacing = 2;
            this.ribbonGroupContainer1.QuickAccessKey = "H";
            this.ribbonGroupContainer1.ShowBorder = false;
            this.ribbonGroupContainer1.Size = new System.Drawing.Size(727, 90);
            this.ribbonGroupContainer1.Text = "Home";
            // 
            // ribbonGroup1
            // 
            this.ribbonGroup1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.showDialogButton1,
            this.ribbonButton1,
            this.ribbonStackLayout1});
            this.ribbonGroup1.DisplayMode = Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroupDisplayMode.Large;
            this.ribbonGroup1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonGroup1.ForeColor = System.Drawing.Color.Empty;
            this.ribbonGroup1.ItemSpacing = 2;
            this.ribbonGroup1.ResizingPriority = 0;
            this.ribbonGroup1.Size = new System.Drawing.Size(110, 82);
            this.ribbonGroup1.StartDialogButton = this.showDialogButton1;
            this.ribbonGroup1.TabIndex = 0;
            this.ribbonGroup1.Text = "Clipboard";
            // 
            // showDialogButton1
            // 
            this.showDialogButton1.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.showDialogButton1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.showDialogButton1.ForeColor = System.Drawing.Color.Empty;
            this.showDialogButton1.Size = new System.Drawing.Size(16, 16);
            // 
            // ribbonButton1
            // 
            this.ribbonButton1.DropDown = this.popup3;
            this.ribbonButton1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonButton1.ForeColor = System.Drawing.Color.Empty;
            this.ribbonButton1.Image = ((System.Drawing.Bitmap)(resources.GetObject("ribbonButton1.Image")));
            this.ribbonButton1.QuickAccessKey = "V";
            this.ribbonButton1.Size = new System.Drawing.Size(38, 62);
            this.ribbonButton1.SplitButtonStyle = Dalletro.Forms.Widgets.Widgets.SplitButtonStyle.Independant;
            this.ribbonButton1.TabIndex = 0;
            this.ribbonButton1.Text = "Paste\r\n";
            this.ribbonButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            // 
            // popup3
            // 
            this.popup3.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.menuItem5});
            this.popup3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.popup3.ForeColor = System.Drawing.Color.Empty;
            this.popup3.LayoutType = Dalletro.Forms.Widgets.Widgets.StackLayoutType.Vertical;
            this.popup3.Location = new System.Drawing.Point(1, 1);
            this.popup3.ResizableWidget = null;
            this.popup3.ShowBorder = false;
            this.popup3.Size = new System.Drawing.Size(128, 41);
            // 
            // menuItem5
            // 
            this.menuItem5.Description = null;
            this.menuItem5.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.menuItem5.ForeColor = System.Drawing.Color.Empty;
            this.menuItem5.Size = new System.Drawing.Size(128, 22);
            this.menuItem5.TabIndex = 0;
            this.menuItem5.Text = "Paste without format";
            // 
            // ribbonStackLayout1
            // 
            this.ribbonStackLayout1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.ribbonButton2,
            this.ribbonButton3,
            this.ribbonButton4});
            this.ribbonStackLayout1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonStackLayout1.ForeColor = System.Drawing.Color.Empty;
            this.ribbonStackLayout1.LayoutType = Dalletro.Forms.Widgets.Widgets.StackLayoutType.Vertical;
            this.ribbonStackLayout1.ShowBorder = false;
            this.ribbonStackLayout1.Size = new System.Drawing.Size(66, 61);
            this.ribbonStackLayout1.TabIndex = 1;
            this.ribbonStackLayout1.Text = "ribbonStackLayout1";
            // 
            // ribbonButton2
            // 
            this.ribbonButton2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonButton2.ForeColor = System.Drawing.Color.Empty;
            this.ribbonButton2.Image = ((System.Drawing.Bitmap)(resources.GetObject("ribbonButton2.Image")));
            this.ribbonButton2.QuickAccessKey = "X";
            this.ribbonButton2.Size = new System.Drawing.Size(43, 20);
            this.ribbonButton2.TabIndex = 0;
            this.ribbonButton2.Text = "Cut";
            // 
            // ribbonButton3
            // 
            this.ribbonButton3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonButton3.ForeColor = System.Drawing.Color.Empty;
            this.ribbonButton3.Image = ((System.Drawing.Bitmap)(resources.GetObject("ribbonButton3.Image")));
            this.ribbonButton3.QuickAccessKey = "C";
            this.ribbonButton3.Size = new System.Drawing.Size(51, 20);
            this.ribbonButton3.TabIndex = 0;
            this.ribbonButton3.Text = "Copy";
            // 
            // ribbonButton4
            // 
            this.ribbonButton4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonButton4.ForeColor = System.Drawing.Color.Empty;
            this.ribbonButton4.Image = ((System.Drawing.Bitmap)(resources.GetObject("ribbonButton4.Image")));
            this.ribbonButton4.QuickAccessKey = "M";
            this.ribbonButton4.Size = new System.Drawing.Size(56, 20);
            this.ribbonButton4.TabIndex = 0;
            this.ribbonButton4.Text = "Magic";
            // 
            // ribbonGroup2
            // 
            this.ribbonGroup2.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.showDialogButton2,
            this.ribbonStackLayout2});
            this.ribbonGroup2.DisplayMode = Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroupDisplayMode.Large;
            this.ribbonGroup2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonGroup2.ForeColor = System.Drawing.Color.Empty;
            this.ribbonGroup2.ItemSpacing = 2;
            this.ribbonGroup2.ResizingPriority = 0;
            this.ribbonGroup2.Size = new System.Drawing.Size(200, 82);
            this.ribbonGroup2.StartDialogButton = this.showDialogButton2;
            this.ribbonGroup2.TabIndex = 1;
            this.ribbonGroup2.Text = "Font";
            // 
            // showDialogButton2
            // 
            this.showDialogButton2.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.showDialogButton2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.showDialogButton2.ForeColor = System.Drawing.Color.Empty;
            this.showDialogButton2.Size = new System.Drawing.Size(16, 16);
            // 
            // ribbonStackLayout2
            // 
            this.ribbonStackLayout2.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.ribbonStackLayout3,
            this.ribbonStackLayout4});
            this.ribbonStackLayout2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonStackLayout2.ForeColor = System.Drawing.Color.Empty;
            this.ribbonStackLayout2.ItemSpacing = 4;
            this.ribbonStackLayout2.LayoutType = Dalletro.Forms.Widgets.Widgets.StackLayoutType.Vertical;
            this.ribbonStackLayout2.ShowBorder = false;
            this.ribbonStackLayout2.Size = new System.Drawing.Size(196, 56);
            this.ribbonStackLayout2.StartOffset = 5;
            this.ribbonStackLayout2.TabIndex = 0;
            this.ribbonStackLayout2.Text = "ribbonStackLayout2";
            // 
            // ribbonStackLayout3
            // 
            this.ribbonStackLayout3.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.ribbonComboBox_Fonts,
            this.ribbonComboBox2});
            this.ribbonStackLayout3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonStackLayout3.ForeColor = System.Drawing.Color.Empty;
            this.ribbonStackLayout3.ShowBorder = false;
            this.ribbonStackLayout3.Size = new System.Drawing.Size(175, 24);
            this.ribbonStackLayout3.TabIndex = 0;
            this.ribbonStackLayout3.Text = "ribbonStackLayout3";
            // 
            // ribbonComboBox_Fonts
            // 
            this.ribbonComboBox_Fonts.DataSource = null;
            this.ribbonComboBox_Fonts.DrawMode = Dalletro.Forms.Widgets.Widgets.ListBoxDrawMode.OwnerDraw;
            this.ribbonComboBox_Fonts.DropDownSize = new System.Drawing.Size(120, 200);
            this.ribbonComboBox_Fonts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ribbonComboBox_Fonts.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonComboBox_Fonts.ForeColor = System.Drawing.Color.Empty;
            this.ribbonComboBox_Fonts.HelpText = null;
            this.ribbonComboBox_Fonts.Padding = new System.Windows.Forms.Padding(0, 0, 16, 0);
            this.ribbonComboBox_Fonts.Size = new System.Drawing.Size(120, 23);
            this.ribbonComboBox_Fonts.TabIndex = 0;
            this.ribbonComboBox_Fonts.DrawListItem += new Dalletro.Forms.Widgets.Widgets.ComboBox.DrawListItemEventHandler(this.ribbonComboBox_Fonts_DrawListItem);
            // 
            // ribbonComboBox2
            // 
            this.ribbonComboBox2.DataSource = null;
            this.ribbonComboBox2.DropDownSize = new System.Drawing.Size(120, 80);
            this.ribbonComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ribbonComboBox2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonComboBox2.ForeColor = System.Drawing.Color.Empty;
            this.ribbonComboBox2.HelpText = null;
            this.ribbonComboBox2.Items.AddRange(new object[] {
            "10",
            "12",
            "14",
            "16",
            "18",
            "20",
            "22",
            "24",
            "34",
            "36",
            "48",
            "72"});
            this.ribbonComboBox2.Padding = new System.Windows.Forms.Padding(0, 0, 16, 0);
            this.ribbonComboBox2.Size = new System.Drawing.Size(45, 23);
            this.ribbonComboBox2.TabIndex = 0;
            // 
            // ribbonStackLayout4
            // 
            this.ribbonStackLayout4.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.buttonGroup2,
            this.buttonGroup3,
            this.buttonGroup1});
            this.ribbonStackLayout4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonStackLayout4.ForeColor = System.Drawing.Color.Empty;
            this.ribbonStackLayout4.ItemSpacing = 3;
            this.ribbonStackLayout4.ShowBorder = false;
            this.ribbonStackLayout4.Size = new System.Drawing.Size(186, 23);
            this.ribbonStackLayout4.StartOffset = 2;
            this.ribbonStackLayout4.TabIndex = 0;
            this.ribbonStackLayout4.Text = "ribbonStackLayout4";
            // 
            // buttonGroup2
            // 
            this.buttonGroup2.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.toolBarButton7,
            this.toolBarButton8,
            this.toolBarButton10});
            this.buttonGroup2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonGroup2.ForeColor = System.Drawing.Color.Empty;
            this.buttonGroup2.Size = new System.Drawing.Size(72, 22);
            this.buttonGroup2.TabIndex = 0;
            this.buttonGroup2.Text = "buttonGroup2";
            // 
            // toolBarButton7
            // 
            this.toolBarButton7.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton7.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton7.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton7.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton7.Image")));
            this.toolBarButton7.Size = new System.Drawing.Size(20, 20);
            this.toolBarButton7.TabIndex = 0;
            this.toolBarButton7.Text = "toolBarButton7";
            // 
            // toolBarButton8
            // 
            this.toolBarButton8.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton8.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton8.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton8.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton8.Image")));
            this.toolBarButton8.Size = new System.Drawing.Size(20, 20);
            this.toolBarButton8.TabIndex = 1;
            this.toolBarButton8.Text = "toolBarButton8";
            // 
            // toolBarButton10
            // 
            this.toolBarButton10.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton10.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton10.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton10.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton10.Image")));
            this.toolBarButton10.Size = new System.Drawing.Size(20, 20);
            this.toolBarButton10.TabIndex = 2;
            this.toolBarButton10.Text = "toolBarButton10";
            // 
            // buttonGroup3
            // 
            this.buttonGroup3.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.toolBarButton9});
            this.buttonGroup3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonGroup3.ForeColor = System.Drawing.Color.Empty;
            this.buttonGroup3.Size = new System.Drawing.Size(43, 22);
            this.buttonGroup3.TabIndex = 1;
            this.buttonGroup3.Text = "buttonGroup3";
            // 
            // toolBarButton9
            // 
            this.toolBarButton9.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton9.DropDown = this.popup5;
            this.toolBarButton9.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton9.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton9.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton9.Image")));
            this.toolBarButton9.Size = new System.Drawing.Size(31, 20);
            this.toolBarButton9.SplitButtonStyle = Dalletro.Forms.Widgets.Widgets.SplitButtonStyle.Independant;
            this.toolBarButton9.TabIndex = 0;
            this.toolBarButton9.Text = "toolBarButton9";
            // 
            // popup5
            // 
            this.popup5.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.colorPicker1,
            this.menuItem9});
            this.popup5.ForeColor = System.Drawing.Color.Empty;
            this.popup5.LayoutType = Dalletro.Forms.Widgets.Widgets.StackLayoutType.Vertical;
            this.popup5.Location = new System.Drawing.Point(1, 1);
            this.popup5.ResizableWidget = null;
            this.popup5.ShowBorder = false;
            this.popup5.Size = new System.Drawing.Size(151, 59);
            // 
            // colorPicker1
            // 
            this.colorPicker1.ForeColor = System.Drawing.Color.Empty;
            this.colorPicker1.Size = new System.Drawing.Size(153, 18);
            this.colorPicker1.TabIndex = 0;
            this.colorPicker1.Text = "colorPicker1";
            // 
            // menuItem9
            // 
            this.menuItem9.Description = null;
            this.menuItem9.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem9.ForeColor = System.Drawing.Color.Empty;
            this.menuItem9.Size = new System.Drawing.Size(151, 22);
            this.menuItem9.TabIndex = 1;
            this.menuItem9.Text = "No color";
            // 
            // buttonGroup1
            // 
            this.buttonGroup1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.toolBarButton5,
            this.toolBarButton6});
            this.buttonGroup1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonGroup1.ForeColor = System.Drawing.Color.Empty;
            this.buttonGroup1.Size = new System.Drawing.Size(52, 22);
            this.buttonGroup1.TabIndex = 2;
            this.buttonGroup1.Text = "buttonGroup1";
            // 
            // toolBarButton5
            // 
            this.toolBarButton5.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton5.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton5.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton5.Image")));
            this.toolBarButton5.Size = new System.Drawing.Size(20, 20);
            this.toolBarButton5.TabIndex = 0;
            this.toolBarButton5.Text = "toolBarButton5";
            // 
            // toolBarButton6
            // 
            this.toolBarButton6.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton6.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton6.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton6.Image")));
            this.toolBarButton6.Size = new System.Drawing.Size(20, 20);
            this.toolBarButton6.TabIndex = 1;
            this.toolBarButton6.Text = "toolBarButton6";
            // 
            // ribbonGroup5
            // 
            this.ribbonGroup5.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.showDialogButton5,
            this.ribbonStackLayout9});
            this.ribbonGroup5.DisplayMode = Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroupDisplayMode.Large;
            this.ribbonGroup5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonGroup5.ForeColor = System.Drawing.Color.Empty;
            this.ribbonGroup5.ItemSpacing = 2;
            this.ribbonGroup5.ResizingPriority = 0;
            this.ribbonGroup5.Size = new System.Drawing.Size(81, 82);
            this.ribbonGroup5.StartDialogButton = this.showDialogButton5;
            this.ribbonGroup5.TabIndex = 4;
            this.ribbonGroup5.Text = "Options";
            // 
            // showDialogButton5
            // 
            this.showDialogButton5.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.showDialogButton5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.showDialogButton5.ForeColor = System.Drawing.Color.Empty;
            this.showDialogButton5.Size = new System.Drawing.Size(16, 16);
            // 
            // ribbonStackLayout9
            // 
            this.ribbonStackLayout9.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.checkbox1,
            this.checkbox2,
            this.checkbox3});
            this.ribbonStackLayout9.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonStackLayout9.ForeColor = System.Drawing.Color.Empty;
            this.ribbonStackLayout9.ItemSpacing = 2;
            this.ribbonStackLayout9.LayoutType = Dalletro.Forms.Widgets.Widgets.StackLayoutType.Vertical;
            this.ribbonStackLayout9.ShowBorder = false;
            this.ribbonStackLayout9.Size = new System.Drawing.Size(77, 58);
            this.ribbonStackLayout9.StartOffset = 2;
            this.ribbonStackLayout9.TabIndex = 0;
            this.ribbonStackLayout9.Text = "ribbonStackLayout9";
            // 
            // checkbox1
            // 
            this.checkbox1.AutoSize = true;
            this.checkbox1.CheckState = System.Windows.Forms.CheckState.Unchecked;
            this.checkbox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.checkbox1.ForeColor = System.Drawing.Color.Empty;
            this.checkbox1.QuickAccessKey = "O1";
            this.checkbox1.Size = new System.Drawing.Size(64, 17);
            this.checkbox1.TabIndex = 0;
            this.checkbox1.Text = "Option1";
            // 
            // checkbox2
            // 
            this.checkbox2.AutoSize = true;
            this.checkbox2.CheckState = System.Windows.Forms.CheckState.Unchecked;
            this.checkbox2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.checkbox2.ForeColor = System.Drawing.Color.Empty;
            this.checkbox2.QuickAccessKey = "O2";
            this.checkbox2.Size = new System.Drawing.Size(67, 17);
            this.checkbox2.TabIndex = 0;
            this.checkbox2.Text = "Option 2";
            // 
            // checkbox3
            // 
            this.checkbox3.AutoSize = true;
            this.checkbox3.CheckState = System.Windows.Forms.CheckState.Unchecked;
            this.checkbox3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.checkbox3.ForeColor = System.Drawing.Color.Empty;
            this.checkbox3.QuickAccessKey = "O3";
            this.checkbox3.Size = new System.Drawing.Size(67, 17);
            this.checkbox3.TabIndex = 0;
            this.checkbox3.Text = "Option 3";
            // 
            // ribbonGroup3
            // 
            this.ribbonGroup3.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.showDialogButton3,
            this.ribbonStackLayout6});
            this.ribbonGroup3.DisplayMode = Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroupDisplayMode.Large;
            this.ribbonGroup3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonGroup3.ForeColor = System.Drawing.Color.Empty;
            this.ribbonGroup3.ItemSpacing = 2;
            this.ribbonGroup3.ResizingPriority = 0;
            this.ribbonGroup3.Size = new System.Drawing.Size(125, 82);
            this.ribbonGroup3.StartDialogButton = this.showDialogButton3;
            this.ribbonGroup3.TabIndex = 2;
            this.ribbonGroup3.Text = "Paragraph";
            // 
            // showDialogButton3
            // 
            this.showDialogButton3.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.showDialogButton3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.showDialogButton3.ForeColor = System.Drawing.Color.Empty;
            this.showDialogButton3.Size = new System.Drawing.Size(16, 16);
            // 
            // ribbonStackLayout6
            // 
            this.ribbonStackLayout6.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.ribbonStackLayout7,
            this.ribbonStackLayout8});
            this.ribbonStackLayout6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonStackLayout6.ForeColor = System.Drawing.Color.Empty;
            this.ribbonStackLayout6.ItemSpacing = 4;
            this.ribbonStackLayout6.LayoutType = Dalletro.Forms.Widgets.Widgets.StackLayoutType.Vertical;
            this.ribbonStackLayout6.ShowBorder = false;
            this.ribbonStackLayout6.Size = new System.Drawing.Size(121, 55);
            this.ribbonStackLayout6.StartOffset = 4;
            this.ribbonStackLayout6.TabIndex = 0;
            this.ribbonStackLayout6.Text = "ribbonStackLayout6";
            // 
            // ribbonStackLayout7
            // 
            this.ribbonStackLayout7.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.buttonGroup4});
            this.ribbonStackLayout7.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonStackLayout7.ForeColor = System.Drawing.Color.Empty;
            this.ribbonStackLayout7.ShowBorder = false;
            this.ribbonStackLayout7.Size = new System.Drawing.Size(102, 23);
            this.ribbonStackLayout7.TabIndex = 0;
            this.ribbonStackLayout7.Text = "ribbonStackLayout7";
            // 
            // buttonGroup4
            // 
            this.buttonGroup4.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.toolBarButton11,
            this.toolBarButton14,
            this.toolBarButton15,
            this.toolBarButton16});
            this.buttonGroup4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonGroup4.ForeColor = System.Drawing.Color.Empty;
            this.buttonGroup4.Size = new System.Drawing.Size(92, 22);
            this.buttonGroup4.TabIndex = 0;
            this.buttonGroup4.Text = "buttonGroup4";
            // 
            // toolBarButton11
            // 
            this.toolBarButton11.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton11.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton11.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton11.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton11.Image")));
            this.toolBarButton11.Size = new System.Drawing.Size(20, 20);
            this.toolBarButton11.TabIndex = 0;
            this.toolBarButton11.Text = "toolBarButton11";
            // 
            // toolBarButton14
            // 
            this.toolBarButton14.Checked = true;
            this.toolBarButton14.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton14.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton14.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton14.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton14.Image")));
            this.toolBarButton14.Size = new System.Drawing.Size(20, 20);
            this.toolBarButton14.TabIndex = 0;
            this.toolBarButton14.Text = "toolBarButton14";
            // 
            // toolBarButton15
            // 
            this.toolBarButton15.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton15.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton15.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton15.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton15.Image")));
            this.toolBarButton15.Size = new System.Drawing.Size(20, 20);
            this.toolBarButton15.TabIndex = 0;
            this.toolBarButton15.Text = "toolBarButton15";
            // 
            // toolBarButton16
            // 
            this.toolBarButton16.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton16.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton16.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton16.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton16.Image")));
            this.toolBarButton16.Size = new System.Drawing.Size(20, 20);
            this.toolBarButton16.TabIndex = 0;
            this.toolBarButton16.Text = "toolBarButton16";
            // 
            // ribbonStackLayout8
            // 
            this.ribbonStackLayout8.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.buttonGroup5,
            this.buttonGroup6});
            this.ribbonStackLayout8.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonStackLayout8.ForeColor = System.Drawing.Color.Empty;
            this.ribbonStackLayout8.ItemSpacing = 3;
            this.ribbonStackLayout8.ShowBorder = false;
            this.ribbonStackLayout8.Size = new System.Drawing.Size(111, 23);
            this.ribbonStackLayout8.TabIndex = 0;
            this.ribbonStackLayout8.Text = "ribbonStackLayout8";
            // 
            // buttonGroup5
            // 
            this.buttonGroup5.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.toolBarButton12,
            this.toolBarButton13});
            this.buttonGroup5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonGroup5.ForeColor = System.Drawing.Color.Empty;
            this.buttonGroup5.Size = new System.Drawing.Size(52, 22);
            this.buttonGroup5.TabIndex = 0;
            this.buttonGroup5.Text = "buttonGroup5";
            // 
            // toolBarButton12
            // 
            this.toolBarButton12.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton12.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton12.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton12.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton12.Image")));
            this.toolBarButton12.Size = new System.Drawing.Size(20, 20);
            this.toolBarButton12.TabIndex = 0;
            this.toolBarButton12.Text = "toolBarButton12";
            // 
            // toolBarButton13
            // 
            this.toolBarButton13.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton13.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton13.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton13.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton13.Image")));
            this.toolBarButton13.Size = new System.Drawing.Size(20, 20);
            this.toolBarButton13.TabIndex = 1;
            this.toolBarButton13.Text = "toolBarButton13";
            // 
            // buttonGroup6
            // 
            this.buttonGroup6.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.toolBarButton17});
            this.buttonGroup6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonGroup6.ForeColor = System.Drawing.Color.Empty;
            this.buttonGroup6.Size = new System.Drawing.Size(43, 22);
            this.buttonGroup6.TabIndex = 1;
            this.buttonGroup6.Text = "buttonGroup6";
            // 
            // toolBarButton17
            // 
            this.toolBarButton17.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton17.DropDown = this.popup4;
            this.toolBarButton17.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton17.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton17.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton17.Image")));
            this.toolBarButton17.Size = new System.Drawing.Size(31, 20);
            this.toolBarButton17.SplitButtonStyle = Dalletro.Forms.Widgets.Widgets.SplitButtonStyle.Independant;
            this.toolBarButton17.TabIndex = 0;
            this.toolBarButton17.Text = "toolBarButton17";
            // 
            // popup4
            // 
            this.popup4.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.menuItem7,
            this.menuItem8});
            this.popup4.ForeColor = System.Drawing.Color.Empty;
            this.popup4.LayoutType = Dalletro.Forms.Widgets.Widgets.StackLayoutType.Vertical;
            this.popup4.Location = new System.Drawing.Point(1, 1);
            this.popup4.ResizableWidget = null;
            this.popup4.ShowBorder = false;
            this.popup4.Size = new System.Drawing.Size(80, 63);
            // 
            // menuItem7
            // 
            this.menuItem7.Description = null;
            this.menuItem7.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem7.ForeColor = System.Drawing.Color.Empty;
            this.menuItem7.Size = new System.Drawing.Size(80, 22);
            this.menuItem7.TabIndex = 0;
            this.menuItem7.Text = "2 columns";
            // 
            // menuItem8
            // 
            this.menuItem8.Description = null;
            this.menuItem8.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem8.ForeColor = System.Drawing.Color.Empty;
            this.menuItem8.Size = new System.Drawing.Size(80, 22);
            this.menuItem8.TabIndex = 1;
            this.menuItem8.Text = "3 columns";
            // 
            // ribbonGroup4
            // 
            this.ribbonGroup4.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.showDialogButton4,
            this.ribbonGroupGallery1});
            this.ribbonGroup4.DisplayMode = Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroupDisplayMode.Large;
            this.ribbonGroup4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonGroup4.ForeColor = System.Drawing.Color.Empty;
            this.ribbonGroup4.ItemSpacing = 2;
            this.ribbonGroup4.ResizingPriority = 0;
            this.ribbonGroup4.Size = new System.Drawing.Size(234, 82);
            this.ribbonGroup4.StartDialogButton = this.showDialogButton4;
            this.ribbonGroup4.TabIndex = 3;
            this.ribbonGroup4.Text = "Styles";
            // 
            // showDialogButton4
            // 
            this.showDialogButton4.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.showDialogButton4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.showDialogButton4.ForeColor = System.Drawing.Color.Empty;
            this.showDialogButton4.Size = new System.Drawing.Size(16, 16);
            // 
            // ribbonGroupGallery1
            // 
            this.ribbonGroupGallery1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.menuHeading3,
            this.galleryButton1,
            this.galleryButton2,
            this.galleryButton3,
            this.menuHeading4,
            this.galleryButton4,
            this.galleryButton5,
            this.galleryButton6});
            this.ribbonGroupGallery1.CurrentSize = new System.Drawing.Size(236, 230);
            this.ribbonGroupGallery1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonGroupGallery1.ForeColor = System.Drawing.Color.Empty;
            this.ribbonGroupGallery1.Popup = this.ribbonGalleryPopup1;
            this.ribbonGroupGallery1.Size = new System.Drawing.Size(230, 62);
            this.ribbonGroupGallery1.TabIndex = 0;
            this.ribbonGroupGallery1.Text = "ribbonGroupGallery1";
            // 
            // menuHeading3
            // 
            this.menuHeading3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.menuHeading3.ForeColor = System.Drawing.Color.Empty;
            this.menuHeading3.Padding = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.menuHeading3.Size = new System.Drawing.Size(0, 0);
            this.menuHeading3.Text = "Inside gradient";
            this.menuHeading3.Visible = false;
            // 
            // galleryButton1
            // 
            this.galleryButton1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.galleryButton1.ForeColor = System.Drawing.Color.Empty;
            this.galleryButton1.Image = ((System.Drawing.Bitmap)(resources.GetObject("galleryButton1.Image")));
            this.galleryButton1.Size = new System.Drawing.Size(70, 58);
            this.galleryButton1.Text = "galleryButton1";
            // 
            // galleryButton2
            // 
            this.galleryButton2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.galleryButton2.ForeColor = System.Drawing.Color.Empty;
            this.galleryButton2.Image = ((System.Drawing.Bitmap)(resources.GetObject("galleryButton2.Image")));
            this.galleryButton2.Size = new System.Drawing.Size(70, 58);
            this.galleryButton2.Text = "galleryButton2";
            // 
            // galleryButton3
            // 
            this.galleryButton3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.galleryButton3.ForeColor = System.Drawing.Color.Empty;
            this.galleryButton3.Image = ((System.Drawing.Bitmap)(resources.GetObject("galleryButton3.Image")));
            this.galleryButton3.Size = new System.Drawing.Size(70, 58);
            this.galleryButton3.Text = "galleryButton3";
            // 
            // menuHeading4
            // 
            this.menuHeading4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.menuHeading4.ForeColor = System.Drawing.Color.Empty;
            this.menuHeading4.Padding = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.menuHeading4.Size = new System.Drawing.Size(0, 0);
            this.menuHeading4.Text = "Glossy";
            this.menuHeading4.Visible = false;
            // 
            // galleryButton4
            // 
            this.galleryButton4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.galleryButton4.ForeColor = System.Drawing.Color.Empty;
            this.galleryButton4.Image = ((System.Drawing.Bitmap)(resources.GetObject("galleryButton4.Image")));
            this.galleryButton4.Size = new System.Drawing.Size(70, 58);
            this.galleryButton4.Text = "galleryButton4";
            this.galleryButton4.ToolTip = ((Dalletro.Forms.Widgets.Widgets.SuperToolTipItem)(resources.GetObject("galleryButton4.ToolTip")));
            // 
            // galleryButton5
            // 
            this.galleryButton5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.galleryButton5.ForeColor = System.Drawing.Color.Empty;
            this.galleryButton5.Image = ((System.Drawing.Bitmap)(resources.GetObject("galleryButton5.Image")));
            this.galleryButton5.Size = new System.Drawing.Size(70, 58);
            this.galleryButton5.Text = "galleryButton5";
            // 
            // galleryButton6
            // 
            this.galleryButton6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.galleryButton6.ForeColor = System.Drawing.Color.Empty;
            this.galleryButton6.Image = ((System.Drawing.Bitmap)(resources.GetObject("galleryButton6.Image")));
            this.galleryButton6.Size = new System.Drawing.Size(70, 58);
            this.galleryButton6.Text = "galleryButton6";
            // 
            // ribbonGalleryPopup1
            // 
            this.ribbonGalleryPopup1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.menuItem6});
            this.ribbonGalleryPopup1.ForeColor = System.Drawing.Color.Empty;
            this.ribbonGalleryPopup1.LayoutType = Dalletro.Forms.Widgets.Widgets.StackLayoutType.Vertical;
            this.ribbonGalleryPopup1.Location = new System.Drawing.Point(1, 1);
            this.ribbonGalleryPopup1.ResizableWidget = null;
            this.ribbonGalleryPopup1.ShowBorder = false;
            this.ribbonGalleryPopup1.Size = new System.Drawing.Size(80, 41);
            // 
            // menuItem6
            // 
            this.menuItem6.Description = null;
            this.menuItem6.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem6.ForeColor = System.Drawing.Color.Empty;
            this.menuItem6.Size = new System.Drawing.Size(80, 22);
            this.menuItem6.TabIndex = 0;
            this.menuItem6.Text = "Clear style";
            // 
            // ribbonGroupContainer2
            // 
            this.ribbonGroupContainer2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonGroupContainer2.ForeColor = System.Drawing.Color.Empty;
            this.ribbonGroupContainer2.ItemSpacing = 2;
            this.ribbonGroupContainer2.QuickAccessKey = "T";
            this.ribbonGroupContainer2.ShowBorder = false;
            this.ribbonGroupContainer2.Size = new System.Drawing.Size(727, 90);
            this.ribbonGroupContainer2.Text = "Tab2";
            // 
            // qat1
            // 
            this.qat1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.toolBarButton2,
            this.toolBarButton3});
            this.qat1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.qat1.ForeColor = System.Drawing.Color.Empty;
            this.qat1.Position = Dalletro.Forms.Widgets.Widgets.Ribbon.QatPosition.TitleBar;
            this.qat1.ShowBorder = false;
            this.qat1.Size = new System.Drawing.Size(76, 22);
            this.qat1.StartOffset = 14;
            // 
            // toolBarButton2
            // 
            this.toolBarButton2.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton2.DropDown = this.popup6;
            this.toolBarButton2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton2.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton2.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton2.Image")));
            this.toolBarButton2.Size = new System.Drawing.Size(31, 20);
            this.toolBarButton2.SplitButtonStyle = Dalletro.Forms.Widgets.Widgets.SplitButtonStyle.Independant;
            this.toolBarButton2.TabIndex = 0;
            this.toolBarButton2.Text = "toolBarButton2";
            // 
            // popup6
            // 
            this.popup6.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.menuItem10});
            this.popup6.ForeColor = System.Drawing.Color.Empty;
            this.popup6.LayoutType = Dalletro.Forms.Widgets.Widgets.StackLayoutType.Vertical;
            this.popup6.Location = new System.Drawing.Point(1, 1);
            this.popup6.ResizableWidget = null;
            this.popup6.ShowBorder = false;
            this.popup6.Size = new System.Drawing.Size(79, 41);
            // 
            // menuItem10
            // 
            this.menuItem10.Description = null;
            this.menuItem10.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem10.ForeColor = System.Drawing.Color.Empty;
            this.menuItem10.Size = new System.Drawing.Size(79, 22);
            this.menuItem10.TabIndex = 0;
            this.menuItem10.Text = "Paste text";
            // 
            // toolBarButton3
            // 
            this.toolBarButton3.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton3.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton3.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton3.Image")));
            this.toolBarButton3.Size = new System.Drawing.Size(20, 20);
            this.toolBarButton3.TabIndex = 1;
            this.toolBarButton3.Text = "toolBarButton3";
            // 
            // qatOptionsButton1
            // 
            this.qatOptionsButton1.ButtonType = Dalletro.Forms.Widgets.Widgets.GlyphButtonType.QatOptions;
            this.qatOptionsButton1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.qatOptionsButton1.ForeColor = System.Drawing.Color.Empty;
            this.qatOptionsButton1.Popup = this.popup1;
            this.qatOptionsButton1.Size = new System.Drawing.Size(11, 20);
            // 
            // popup1
            // 
            this.popup1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.menuHeading1,
            this.ribbonActionMenuItem1,
            this.menuSeparator1,
            this.ribbonActionMenuItem2,
            this.menuHeading2,
            this.menuItem1,
            this.menuItem2});
            this.popup1.ForeColor = System.Drawing.Color.Empty;
            this.popup1.LayoutType = Dalletro.Forms.Widgets.Widgets.StackLayoutType.Vertical;
            this.popup1.Location = new System.Drawing.Point(1, 1);
            this.popup1.ResizableWidget = null;
            this.popup1.ShowBorder = false;
            this.popup1.Size = new System.Drawing.Size(196, 144);
            // 
            // menuHeading1
            // 
            this.menuHeading1.ForeColor = System.Drawing.Color.Empty;
            this.menuHeading1.Padding = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.menuHeading1.Size = new System.Drawing.Size(196, 17);
            this.menuHeading1.Text = "Customize Quick Access Toolbar";
            // 
            // ribbonActionMenuItem1
            // 
            this.ribbonActionMenuItem1.Action = Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonMenuItemAction.ShowBelow;
            this.ribbonActionMenuItem1.Description = null;
            this.ribbonActionMenuItem1.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.ribbonActionMenuItem1.ForeColor = System.Drawing.Color.Empty;
            this.ribbonActionMenuItem1.Ribbon = this.ribbon1;
            this.ribbonActionMenuItem1.Size = new System.Drawing.Size(196, 22);
            this.ribbonActionMenuItem1.Text = "Show below the Ribbon";
            // 
            // menuSeparator1
            // 
            this.menuSeparator1.ForeColor = System.Drawing.Color.Empty;
            this.menuSeparator1.Padding = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.menuSeparator1.Size = new System.Drawing.Size(196, 3);
            // 
            // ribbonActionMenuItem2
            // 
            this.ribbonActionMenuItem2.Action = Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonMenuItemAction.MinimizeRibbon;
            this.ribbonActionMenuItem2.Description = null;
            this.ribbonActionMenuItem2.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.ribbonActionMenuItem2.ForeColor = System.Drawing.Color.Empty;
            this.ribbonActionMenuItem2.Ribbon = this.ribbon1;
            this.ribbonActionMenuItem2.Size = new System.Drawing.Size(196, 22);
            this.ribbonActionMenuItem2.Text = "Minimize the Ribbon";
            // 
            // menuHeading2
            // 
            this.menuHeading2.ForeColor = System.Drawing.Color.Empty;
            this.menuHeading2.Padding = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.menuHeading2.Size = new System.Drawing.Size(196, 17);
            this.menuHeading2.TabIndex = 1;
            this.menuHeading2.Text = "Custom items";
            // 
            // menuItem1
            // 
            this.menuItem1.Checked = true;
            this.menuItem1.Description = null;
            this.menuItem1.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem1.DropDown = this.popup7;
            this.menuItem1.ForeColor = System.Drawing.Color.Empty;
            this.menuItem1.Size = new System.Drawing.Size(196, 22);
            this.menuItem1.SplitButtonStyle = Dalletro.Forms.Widgets.Widgets.SplitButtonStyle.Independant;
            this.menuItem1.TabIndex = 2;
            this.menuItem1.Text = "Checked menu item";
            // 
            // menuItem2
            // 
            this.menuItem2.Description = null;
            this.menuItem2.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem2.ForeColor = System.Drawing.Color.Empty;
            this.menuItem2.Image = ((System.Drawing.Bitmap)(resources.GetObject("menuItem2.Image")));
            this.menuItem2.Size = new System.Drawing.Size(196, 22);
            this.menuItem2.TabIndex = 3;
            this.menuItem2.Text = "Menu item with image";
            // 
            // ribbonTabBar1
            // 
            this.ribbonTabBar1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ribbonTabBar1.ForeColor = System.Drawing.Color.Empty;
            this.ribbonTabBar1.ItemSpacing = 4;
            this.ribbonTabBar1.Padding = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.ribbonTabBar1.PageSwitcher = this.ribbonPageSwitcher1;
            this.ribbonTabBar1.ShowBorder = false;
            this.ribbonTabBar1.Size = new System.Drawing.Size(656, 23);
            // 
            // toolBarButton1
            // 
            this.toolBarButton1.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.toolBarButton1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton1.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton1.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton1.Image")));
            this.toolBarButton1.Size = new System.Drawing.Size(20, 20);
            this.toolBarButton1.ToolTip = ((Dalletro.Forms.Widgets.Widgets.SuperToolTipItem)(resources.GetObject("toolBarButton1.ToolTip")));
            // 
            // dalletroStatusBar1
            // 
            this.dalletroStatusBar1.Location = new System.Drawing.Point(3, 445);
            this.dalletroStatusBar1.MainContainer = this.statusBar1;
            this.dalletroStatusBar1.Name = "dalletroStatusBar1";
            this.dalletroStatusBar1.Size = new System.Drawing.Size(731, 22);
            this.dalletroStatusBar1.TabIndex = 1;
            this.dalletroStatusBar1.Text = "dalletroStatusBar1";
            // 
            // statusBar1
            // 
            this.statusBar1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.toolBarButton4,
            this.toolBarSeparator1,
            this.label2,
            this.progressBar_status,
            this.toolBarSeparator2,
            this.hyperlink_dalletro,
            this.statusBarButtonGroup1,
            this.label_progress,
            this.trackBar1});
            this.statusBar1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.statusBar1.ForeColor = System.Drawing.Color.Empty;
            this.statusBar1.Padding = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.statusBar1.ShowGrip = true;
            this.statusBar1.Text = "statusBar1";
            this.statusBar1.WidgetsInExtension = 3;
            // 
            // toolBarButton4
            // 
            this.toolBarButton4.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.ImageAndText;
            this.toolBarButton4.DropDown = this.popup2;
            this.toolBarButton4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarButton4.ForeColor = System.Drawing.Color.Empty;
            this.toolBarButton4.Image = ((System.Drawing.Bitmap)(resources.GetObject("toolBarButton4.Image")));
            this.toolBarButton4.Size = new System.Drawing.Size(73, 20);
            this.toolBarButton4.SplitButtonStyle = Dalletro.Forms.Widgets.Widgets.SplitButtonStyle.Integral;
            this.toolBarButton4.TabIndex = 8;
            this.toolBarButton4.Text = "Theme";
            // 
            // popup2
            // 
            this.popup2.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.menuItem_BlueSkin,
            this.menuItem_BlackSkin});
            this.popup2.ForeColor = System.Drawing.Color.Empty;
            this.popup2.LayoutType = Dalletro.Forms.Widgets.Widgets.StackLayoutType.Vertical;
            this.popup2.Location = new System.Drawing.Point(1, 1);
            this.popup2.ResizableWidget = null;
            this.popup2.ShowBorder = false;
            this.popup2.Size = new System.Drawing.Size(81, 63);
            // 
            // menuItem_BlueSkin
            // 
            this.menuItem_BlueSkin.Description = null;
            this.menuItem_BlueSkin.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem_BlueSkin.ForeColor = System.Drawing.Color.Empty;
            this.menuItem_BlueSkin.Size = new System.Drawing.Size(81, 22);
            this.menuItem_BlueSkin.TabIndex = 0;
            this.menuItem_BlueSkin.Text = "Blue skin";
            this.menuItem_BlueSkin.Click += new Dalletro.Forms.Widgets.Widgets.WidgetBase.ClickEventHandler(this.menuItem_BlueSkin_Click);
            // 
            // menuItem_BlackSkin
            // 
            this.menuItem_BlackSkin.Description = null;
            this.menuItem_BlackSkin.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem_BlackSkin.ForeColor = System.Drawing.Color.Empty;
            this.menuItem_BlackSkin.Size = new System.Drawing.Size(81, 22);
            this.menuItem_BlackSkin.TabIndex = 1;
            this.menuItem_BlackSkin.Text = "Black skin";
            this.menuItem_BlackSkin.Click += new Dalletro.Forms.Widgets.Widgets.WidgetBase.ClickEventHandler(this.menuItem_BlackSkin_Click);
            // 
            // toolBarSeparator1
            // 
            this.toolBarSeparator1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarSeparator1.ForeColor = System.Drawing.Color.Empty;
            this.toolBarSeparator1.Padding = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.toolBarSeparator1.Size = new System.Drawing.Size(6, 20);
            this.toolBarSeparator1.TabIndex = 1;
            this.toolBarSeparator1.Text = "toolBarSeparator1";
            // 
            // label2
            // 
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.ForeColor = System.Drawing.Color.Empty;
            this.label2.Size = new System.Drawing.Size(82, 17);
            this.label2.TabIndex = 2;
            this.label2.Text = "Downloading...";
            // 
            // progressBar_status
            // 
            this.progressBar_status.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.progressBar_status.ForeColor = System.Drawing.Color.Empty;
            this.progressBar_status.Margin = new System.Windows.Forms.Padding(2);
            this.progressBar_status.Padding = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.progressBar_status.ShowPercentage = true;
            this.progressBar_status.Size = new System.Drawing.Size(120, 16);
            this.progressBar_status.TabIndex = 3;
            this.progressBar_status.Text = "progressBar1";
            // 
            // toolBarSeparator2
            // 
            this.toolBarSeparator2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolBarSeparator2.ForeColor = System.Drawing.Color.Empty;
            this.toolBarSeparator2.Padding = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.toolBarSeparator2.Size = new System.Drawing.Size(6, 20);
            this.toolBarSeparator2.TabIndex = 4;
            this.toolBarSeparator2.Text = "toolBarSeparator2";
            // 
            // hyperlink_dalletro
            // 
            this.hyperlink_dalletro.Effect = Dalletro.Forms.Widgets.Widgets.HyperlinkEffect.NeverUnderline;
            this.hyperlink_dalletro.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.hyperlink_dalletro.ForeColor = System.Drawing.Color.Empty;
            this.hyperlink_dalletro.Size = new System.Drawing.Size(41, 17);
            this.hyperlink_dalletro.TabIndex = 5;
            this.hyperlink_dalletro.Text = "Dalletro";
            // 
            // statusBarButtonGroup1
            // 
            this.statusBarButtonGroup1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.statusBarButton1,
            this.statusBarButton2});
            this.statusBarButtonGroup1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.statusBarButtonGroup1.ForeColor = System.Drawing.Color.Empty;
            this.statusBarButtonGroup1.Size = new System.Drawing.Size(44, 22);
            this.statusBarButtonGroup1.TabIndex = 6;
            this.statusBarButtonGroup1.Text = "statusBarButtonGroup1";
            // 
            // statusBarButton1
            // 
            this.statusBarButton1.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.statusBarButton1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.statusBarButton1.ForeColor = System.Drawing.Color.Empty;
            this.statusBarButton1.Image = ((System.Drawing.Bitmap)(resources.GetObject("statusBarButton1.Image")));
            this.statusBarButton1.Size = new System.Drawing.Size(14, 14);
            this.statusBarButton1.TabIndex = 0;
            this.statusBarButton1.Text = "statusBarButton1";
            // 
            // statusBarButton2
            // 
            this.statusBarButton2.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.statusBarButton2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.statusBarButton2.ForeColor = System.Drawing.Color.Empty;
            this.statusBarButton2.Image = ((System.Drawing.Bitmap)(resources.GetObject("statusBarButton2.Image")));
            this.statusBarButton2.Size = new System.Drawing.Size(14, 14);
            this.statusBarButton2.TabIndex = 1;
            this.statusBarButton2.Text = "statusBarButton2";
            // 
            // trackBar1
            // 
            this.trackBar1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.trackBar1.ForeColor = System.Drawing.Color.Empty;
            this.trackBar1.Padding = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.trackBar1.Size = new System.Drawing.Size(140, 18);
            this.trackBar1.TabIndex = 7;
            this.trackBar1.Text = "trackBar1";
            this.trackBar1.ValueChanged += new Dalletro.Forms.Widgets.Widgets.TrackBar.ValueChangedEventHandler(this.trackBar1_ValueChanged);
            // 
            // applicationMenuItem5
            // 
            this.applicationMenuItem5.Description = null;
            this.applicationMenuItem5.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.applicationMenuItem5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.applicationMenuItem5.ForeColor = System.Drawing.Color.Empty;
            this.applicationMenuItem5.Location = new System.Drawing.Point(6, 172);
            this.applicationMenuItem5.Size = new System.Drawing.Size(152, 38);
            this.applicationMenuItem5.TabIndex = 4;
            this.applicationMenuItem5.Text = "applicationMenuItem5";
            // 
            // applicationMenuItem6
            // 
            this.applicationMenuItem6.Description = null;
            this.applicationMenuItem6.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.applicationMenuItem6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.applicationMenuItem6.ForeColor = System.Drawing.Color.Empty;
            this.applicationMenuItem6.Location = new System.Drawing.Point(6, 172);
            this.applicationMenuItem6.Size = new System.Drawing.Size(152, 38);
            this.applicationMenuItem6.TabIndex = 4;
            this.applicationMenuItem6.Text = "applicationMenuItem6";
            // 
            // backgroundWorker_Fonts
            // 
            this.backgroundWorker_Fonts.DoWork += new System.ComponentModel.DoWorkEventHandler(this.backgroundWorker_Fonts_DoWork);
            this.backgroundWorker_Fonts.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.backgroundWorker_Fonts_RunWorkerCompleted);
            // 
            // hostSurface1
            // 
            this.hostSurface1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.hostSurface1.Location = new System.Drawing.Point(3, 143);
            this.hostSurface1.MainContainer = this.gradientPanel1;
            this.hostSurface1.Name = "hostSurface1";
            this.hostSurface1.Size = new System.Drawing.Size(731, 302);
            this.hostSurface1.TabIndex = 2;
            this.hostSurface1.Text = "hostSurface1";
            // 
            // gradientPanel1
            // 
            this.gradientPanel1.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.panelWithShadows1});
            this.gradientPanel1.ForeColor = System.Drawing.Color.Empty;
            this.gradientPanel1.Text = "gradientPanel1";
            // 
            // panelWithShadows1
            // 
            this.panelWithShadows1.BackColor = System.Drawing.Color.White;
            this.panelWithShadows1.ForeColor = System.Drawing.Color.Empty;
            this.panelWithShadows1.Location = new System.Drawing.Point(0, 0);
            this.panelWithShadows1.Padding = new System.Windows.Forms.Padding(10);
            this.panelWithShadows1.Size = new System.Drawing.Size(731, 302);
            this.panelWithShadows1.TabIndex = 0;
            this.panelWithShadows1.Text = "panelWithShadows1";
            // 
            // popup7
            // 
            this.popup7.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.menuItem3,
            this.menuItem4,
            this.menuItem11});
            this.popup7.ForeColor = System.Drawing.Color.Empty;
            this.popup7.LayoutType = Dalletro.Forms.Widgets.Widgets.StackLayoutType.Vertical;
            this.popup7.Location = new System.Drawing.Point(1, 1);
            this.popup7.ResizableWidget = null;
            this.popup7.ShowBorder = false;
            this.popup7.Size = new System.Drawing.Size(111, 85);
            // 
            // menuItem3
            // 
            this.menuItem3.Description = null;
            this.menuItem3.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem3.ForeColor = System.Drawing.Color.Empty;
            this.menuItem3.Size = new System.Drawing.Size(111, 22);
            this.menuItem3.TabIndex = 0;
            this.menuItem3.Text = "Sub menu item1";
            // 
            // menuItem4
            // 
            this.menuItem4.Description = null;
            this.menuItem4.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem4.ForeColor = System.Drawing.Color.Empty;
            this.menuItem4.Size = new System.Drawing.Size(111, 22);
            this.menuItem4.TabIndex = 1;
            this.menuItem4.Text = "Sub menu item 2";
            // 
            // menuItem11
            // 
            this.menuItem11.Description = null;
            this.menuItem11.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem11.ForeColor = System.Drawing.Color.Empty;
            this.menuItem11.Size = new System.Drawing.Size(111, 22);
            this.menuItem11.TabIndex = 2;
            this.menuItem11.Text = "Sub menu item 3";
            // 
            // popup8
            // 
            this.popup8.Children.AddRange(new Dalletro.Forms.Widgets.Widgets.WidgetBase[] {
            this.menuHeading5,
            this.menuItem12,
            this.menuItem13});
            this.popup8.ForeColor = System.Drawing.Color.Empty;
            this.popup8.LayoutType = Dalletro.Forms.Widgets.Widgets.StackLayoutType.Vertical;
            this.popup8.Location = new System.Drawing.Point(1, 1);
            this.popup8.ResizableWidget = null;
            this.popup8.ShowBorder = false;
            this.popup8.Size = new System.Drawing.Size(99, 80);
            // 
            // menuItem12
            // 
            this.menuItem12.Description = null;
            this.menuItem12.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem12.ForeColor = System.Drawing.Color.Empty;
            this.menuItem12.Size = new System.Drawing.Size(99, 22);
            this.menuItem12.TabIndex = 0;
            this.menuItem12.Text = "As old format";
            // 
            // menuItem13
            // 
            this.menuItem13.Description = null;
            this.menuItem13.DisplayStyle = Dalletro.Forms.Widgets.Widgets.ToolBarButtonDisplayStyle.Image;
            this.menuItem13.ForeColor = System.Drawing.Color.Empty;
            this.menuItem13.Size = new System.Drawing.Size(99, 22);
            this.menuItem13.TabIndex = 1;
            this.menuItem13.Text = "As new format";
            // 
            // menuHeading5
            // 
            this.menuHeading5.ForeColor = System.Drawing.Color.Empty;
            this.menuHeading5.Padding = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.menuHeading5.Size = new System.Drawing.Size(99, 17);
            this.menuHeading5.TabIndex = 2;
            this.menuHeading5.Text = "Save as";
            // 
            // label_progress
            // 
            this.label_progress.ForeColor = System.Drawing.Color.Empty;
            this.label_progress.Size = new System.Drawing.Size(34, 17);
            this.label_progress.TabIndex = 9;
            this.label_progress.Text = "50 %";
            // 
            // FormRibbon
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(737, 468);
            this.Controls.Add(this.hostSurface1);
            this.Controls.Add(this.dalletroStatusBar1);
            this.Controls.Add(this.dalletroRibbon1);
            this.ExtendedText = "SharpWidgetsUI demo";
            this.IntegrateRibbon = this.ribbon1;
            this.IntegrateStatusBar = this.statusBar1;
            this.Name = "FormRibbon";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "FormRibbon";
            this.TitleBarBounds = new System.Drawing.Rectangle(0, 0, 737, 28);
            this.Load += new System.EventHandler(this.FormRibbon_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dalletroRibbon1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dalletroStatusBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.hostSurface1)).EndInit();
            this.ResumeLayout(false);
        }

        private Dalletro.Forms.Widgets.Widgets.Ribbon.DalletroRibbon dalletroRibbon1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon ribbon1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationButton applicationButton1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationMenu applicationMenu1;
        private Dalletro.Forms.Widgets.Widgets.Button button1;
        private Dalletro.Forms.Widgets.Widgets.Button button2;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonPageSwitcher ribbonPageSwitcher1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroupContainer ribbonGroupContainer1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroupContainer ribbonGroupContainer2;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.QAT qat1;
        private Dalletro.Forms.Widgets.Widgets.QATOptionsButton qatOptionsButton1;
        private Dalletro.Forms.Widgets.Widgets.Popup popup1;
        private Dalletro.Forms.Widgets.Widgets.MenuHeading menuHeading1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonActionMenuItem ribbonActionMenuItem1;
        private Dalletro.Forms.Widgets.Widgets.MenuSeparator menuSeparator1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonActionMenuItem ribbonActionMenuItem2;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonTabBar ribbonTabBar1;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.DalletroStatusBar dalletroStatusBar1;
        private Dalletro.Forms.Widgets.Widgets.StatusBar statusBar1;
        private Dalletro.Forms.Widgets.Widgets.MenuHeading menuHeading2;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem1;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem2;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton2;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton3;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton4;
        private Dalletro.Forms.Widgets.Widgets.ToolBarSeparator toolBarSeparator1;
        private Dalletro.Forms.Widgets.Widgets.Label label2;
        private Dalletro.Forms.Widgets.Widgets.ProgressBar progressBar_status;
        private Dalletro.Forms.Widgets.Widgets.ToolBarSeparator toolBarSeparator2;
        private Dalletro.Forms.Widgets.Widgets.Hyperlink hyperlink_dalletro;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.StatusBarButtonGroup statusBarButtonGroup1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.StatusBarButton statusBarButton1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.StatusBarButton statusBarButton2;
        private Dalletro.Forms.Widgets.Widgets.TrackBar trackBar1;
        private Dalletro.Forms.Widgets.Widgets.Popup popup2;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem_BlueSkin;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem_BlackSkin;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationMenuItem applicationMenuItem1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationMenuItem applicationMenuItem2;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationMenuItem applicationMenuItem3;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationMenuItem applicationMenuItem4;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationMenuItem applicationMenuItem5;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ApplicationMenuItem applicationMenuItem6;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroup ribbonGroup1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ShowDialogButton showDialogButton1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonButton ribbonButton1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout ribbonStackLayout1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonButton ribbonButton2;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonButton ribbonButton3;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonButton ribbonButton4;
        private Dalletro.Forms.Widgets.Widgets.Popup popup3;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroup ribbonGroup2;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ShowDialogButton showDialogButton2;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem5;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout ribbonStackLayout2;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout ribbonStackLayout3;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonComboBox ribbonComboBox_Fonts;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout ribbonStackLayout4;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ButtonGroup buttonGroup2;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton7;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton8;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ButtonGroup buttonGroup3;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton9;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton10;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroup ribbonGroup3;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ShowDialogButton showDialogButton3;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout ribbonStackLayout6;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout ribbonStackLayout7;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ButtonGroup buttonGroup4;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton11;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout ribbonStackLayout8;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ButtonGroup buttonGroup5;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton12;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton13;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ShowDialogButton showDialogButton4;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroup ribbonGroup4;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroupGallery ribbonGroupGallery1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGalleryPopup ribbonGalleryPopup1;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem6;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton14;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton15;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton16;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ButtonGroup buttonGroup6;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton17;
        private Dalletro.Forms.Widgets.Widgets.Popup popup4;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem7;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem8;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.GalleryButton galleryButton1;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.GalleryButton galleryButton2;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.GalleryButton galleryButton3;
        private Dalletro.Forms.Widgets.Widgets.MenuHeading menuHeading3;
        private Dalletro.Forms.Widgets.Widgets.MenuHeading menuHeading4;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.GalleryButton galleryButton4;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.GalleryButton galleryButton5;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.GalleryButton galleryButton6;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonGroup ribbonGroup5;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ShowDialogButton showDialogButton5;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonStackLayout ribbonStackLayout9;
        private Dalletro.Forms.Widgets.Widgets.Checkbox checkbox1;
        private Dalletro.Forms.Widgets.Widgets.Checkbox checkbox2;
        private Dalletro.Forms.Widgets.Widgets.Checkbox checkbox3;
        private Dalletro.Forms.Widgets.Widgets.Popup popup5;
        private Dalletro.Forms.Widgets.Widgets.ColorPicker colorPicker1;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem9;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.ButtonGroup buttonGroup1;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton5;
        private Dalletro.Forms.Widgets.Widgets.ToolBarButton toolBarButton6;
        private Dalletro.Forms.Widgets.Widgets.Popup popup6;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem10;
        private System.ComponentModel.BackgroundWorker backgroundWorker_Fonts;
        private Dalletro.Forms.Widgets.Widgets.Ribbon.RibbonComboBox ribbonComboBox2;
        private Dalletro.Forms.Widgets.HostSurface hostSurface1;
        private Dalletro.Forms.Widgets.Widgets.GradientPanel gradientPanel1;
        private Dalletro.Forms.Widgets.Widgets.PanelWithShadows panelWithShadows1;
        private Dalletro.Forms.Widgets.Widgets.Popup popup7;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem3;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem4;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem11;
        private Dalletro.Forms.Widgets.Widgets.Popup popup8;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem12;
        private Dalletro.Forms.Widgets.Widgets.MenuItem menuItem13;
        private Dalletro.Forms.Widgets.Widgets.MenuHeading menuHeading5;
        private Dalletro.Forms.Widgets.Widgets.Label label_progress;
    }
}
