Imports System.Windows.Forms
Imports System.Reflection
Imports Dalletro.Forms.Licensing

''' <summary>
''' The licence check as the program meets it: every HostSurface asks ProductLicenseProvider, the
''' expired trial decides, and FormInstallLicense refuses what does not verify. Prompts are answered
''' No (or OK) as a user would; nothing here sets the status or passes the check.
''' </summary>
Public Class LicensingTests

    ''' <summary>A licence file's XML with all eight fields, signed by nobody.</summary>
    Private Const sUnsignedLicence As String = "<Tid><Buyer>Jane Doe</Buyer><SerialNumber>S-1</SerialNumber><ExpirationCode>E-1</ExpirationCode><Email>jane@example.org</Email><Company>Doe Ltd</Company><ExpiresOn>31-12-2030</ExpiresOn><Hash>H</Hash><Signature>AAAA</Signature></Tid>"

    ''' <summary>
    ''' Reads the private oLicense field of HostSurfaceBase by reflection. GetField returns Nothing
    ''' when no such field exists, so a renamed field shows up here as a NullReferenceException.
    ''' </summary>
    Private Shared Function LicenceOf(ByVal oSurface As HostSurfaceBase) As Object
        Return GetType(HostSurfaceBase).GetField("oLicense", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oSurface)
    End Function

    ''' <summary>Runs a control's own protected handler, as the window message would.</summary>
    Private Shared Sub Raise(ByVal oControl As Control, ByVal sMethod As String, ByVal e As EventArgs)
        ' Looks up a non-public instance method by name and by the runtime type of e, so a
        ' MouseEventArgs selects OnMouseDown(MouseEventArgs) and a PaintEventArgs selects OnPaint.
        ' An exception from the handler arrives wrapped in a TargetInvocationException.
        Dim oMethod As MethodInfo = oControl.GetType().GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {e.GetType()}, Nothing)
        oMethod.Invoke(oControl, New Object() {e})
    End Sub

    ''' <summary>
    ''' Clicks FormInstallLicense's "Select" button, picks sFile in the open dialog as a user would,
    ''' and returns the captions of the message boxes that followed (each answered by TestHost).
    ''' </summary>
    Private Shared Function SelectLicenceFile(ByVal oDialog As FormInstallLicense, ByVal sFile As String) As List(Of String)
        ' Set once the open dialog has been answered for the first time. It switches the answer
        ' from folder to file name, and it is asserted after the dialogs close.
        Dim bPicked As Boolean = False
        ' TestHost records the caption of each message box it answers; clearing the list first
        ' keeps only the boxes from this selection.
        TestHost.colAnsweredCaptions.Clear()
        ' A timer ticks inside the dialogs' modal loops and answers the open dialog on each tick
        ' until it closes.
        Dim oTimer As New Windows.Forms.Timer() With {.Interval = 100}
        ' Each tick walks every control of each open form whose type name contains "DialogForm",
        ' looking for the editable combo box that takes the name and the Open button (ignoring its
        ' & mnemonic). The first answer types the folder and clicks Open to move there; each later
        ' answer types the file name.
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                        Dim sType As String = oForm.GetType().FullName
                                        If sType.Contains("DialogForm") Then
                                            Dim oAll As New List(Of Control)
                                            Dim oWalk As Action(Of Control) = Nothing
                                            oWalk = Sub(c)
                                                        oAll.Add(c)
                                                        For Each oChild As Control In c.Controls
                                                            oWalk(oChild)
                                                        Next
                                                    End Sub
                                            oWalk(oForm)
                                            Dim oName As Control = oAll.OfType(Of Windows.Forms.ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                            Dim oOpen As Windows.Forms.Button = oAll.OfType(Of Windows.Forms.Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Open")
                                            If oName IsNot Nothing AndAlso oOpen IsNot Nothing Then
                                                ' As a user would: go to the file's folder, then pick the file.
                                                oName.Text = If(bPicked, IO.Path.GetFileName(sFile), IO.Path.GetDirectoryName(sFile))
                                                bPicked = True
                                                oOpen.PerformClick()
                                            End If
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
        Try
            ' PerformClick opens the dialog modally and returns only when it, and any message box
            ' after it, has closed. The timer keeps ticking inside those modal loops.
            oDialog.SelectLicenseButton.PerformClick()
        Finally
            ' Disposed in Finally so it cannot answer the dialogs of later tests.
            oTimer.Dispose()
        End Try
        Assert.True(bPicked, "the open dialog was not answered")
        ' Returns a copy, so later clears of colAnsweredCaptions do not change it.
        Return New List(Of String)(TestHost.colAnsweredCaptions)
    End Function

    Private Shared Function InstalledLicence() As Object
        ' Returns the "License File" value under HKCU\Widgets\License Settings, or Nothing when
        ' the key or the value is absent. Tests compare it before and after to show that nothing
        ' was installed.
        Using oKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Widgets\License Settings")
            Return If(oKey Is Nothing, Nothing, oKey.GetValue("License File"))
        End Using
    End Function

    <Fact>
    Public Sub EverySurfaceHoldsTheProductLicenceFromTheProvider()
        ' One surface comes through TestHost on a form and one is bare; both must hold the very
        ' instance that GetInstance returns.
        Dim oFirst As HostSurface = TestHost.NewSurface(New GradientPanel())
        Dim oSecond As New HostSurface()
        Assert.Same(ProductLicense.GetInstance(), LicenceOf(oFirst))
        Assert.Same(ProductLicense.GetInstance(), LicenceOf(oSecond))
        oFirst.FindForm().Dispose()
        oSecond.Dispose()
    End Sub

    <Fact>
    Public Sub WithoutAVerifiedKeyTheExpiredTrialDecides()
        ' A surface is created first, as the program would, before the licence is inspected. The
        ' tests expect no verified signature, an expired trial status, and a fresh TrialLicense
        ' that also reports expiry.
        TestHost.NewSurface(New GradientPanel()).FindForm().Dispose()
        Dim oLicence As ProductLicense = ProductLicense.GetInstance()
        Assert.False(oLicence.VerifySignature())
        Assert.Equal(LicensingStatus.TrialExpired, oLicence.GetStatus())
        Assert.True(New TrialLicense().IsTrialExpired())
    End Sub

    <Fact>
    Public Sub ExpiredTrialIgnoresMouseDownMoveUpAndDrawsTheBanner()
        Dim oPanel As New GradientPanel()
        Dim oSurface As HostSurface = TestHost.NewSurface(oPanel)
        Dim oSeen As New List(Of String)
        AddHandler oPanel.MouseDown, Sub(s, e) oSeen.Add("down")
        AddHandler oPanel.MouseMove, Sub(s, e) oSeen.Add("move")
        AddHandler oPanel.MouseUp, Sub(s, e) oSeen.Add("up")
        ' With the trial expired, the press, move and release reach the surface but none is passed
        ' on to the panel, so no handler runs.
        Raise(oSurface, "OnMouseDown", TestHost.MouseAt(20, 20))
        Raise(oSurface, "OnMouseMove", TestHost.MouseAt(25, 20))
        Raise(oSurface, "OnMouseUp", TestHost.MouseAt(25, 20))
        Assert.Empty(oSeen)

        ' The banner: the orange strip across the top-right corner (its text is a hidden string).
        Using oBitmap As New Bitmap(oSurface.Width, oSurface.Height), g As Graphics = Graphics.FromImage(oBitmap)
            ' OnPaint draws into the bitmap. The point 31 pixels left of the right edge at y=20
            ' lies in the banner's strip.
            Raise(oSurface, "OnPaint", New PaintEventArgs(g, oSurface.ClientRectangle))
            Assert.Equal(Color.DarkOrange.ToArgb(), oBitmap.GetPixel(oSurface.ClientRectangle.Right - 31, 20).ToArgb())
        End Using
        oSurface.FindForm().Dispose()
    End Sub

    <Fact>
    Public Sub ExpiredTrialStillSendsKeysToTheFocusedWidget()
        Dim oPanel As New GradientPanel()
        Dim oSurface As HostSurface = TestHost.NewSurface(oPanel)
        Dim oKeys As New List(Of Keys)
        Dim oChars As New List(Of Char)
        AddHandler oPanel.KeyDown, Sub(s, e) oKeys.Add(e.KeyCode)
        AddHandler oPanel.KeyPress, Sub(s, e) oChars.Add(e.KeyChar)
        ' Keyboard input is not blocked: once the panel is the focused widget, KeyDown and
        ' KeyPress each reach it once.
        oSurface.SetFocusedWidget(oPanel)
        Raise(oSurface, "OnKeyDown", New KeyEventArgs(Keys.A))
        Raise(oSurface, "OnKeyPress", New KeyPressEventArgs("a"c))
        Assert.Equal(New Keys() {Keys.A}, oKeys.ToArray())
        Assert.Equal(New Char() {"a"c}, oChars.ToArray())
        oSurface.FindForm().Dispose()
    End Sub

    <Fact>
    Public Sub DesignTimeRegistryLicenceIsUnreadableWithoutItsHiddenKey()
        ' The registry key and value names are hidden strings, so nothing is read back and nothing
        ' verifies; the install dialog that the prompt's Yes would open is shown with its images.
        TestHost.AnswerPromptsNo()
        Dim oLicence As ProductLicense = ProductLicense.GetInstance()
        ' LoadFromRegistry reads nothing that verifies, so VerifySignature stays False. The dialog
        ' is shown and pumped once so that its images load, and its product label stays empty.
        oLicence.LoadFromRegistry()
        Assert.False(oLicence.VerifySignature())
        Using oDialog As New FormInstallLicense()
            oDialog.Show()
            Application.DoEvents()
            Assert.NotNull(oDialog.PictureBox1.Image)
            Assert.NotNull(oDialog.SelectLicenseButton.Image)
            Assert.NotNull(oDialog.WebsiteLinkLabel.Image)
            Assert.Equal(String.Empty, oDialog.ProductLabel.Text)
        End Using
    End Sub

    <Fact>
    Public Sub UnverifiedLicenceFileIsRefusedAndNothingIsInstalled()
        TestHost.AnswerPromptsNo()
        ' A unique file name in the temp folder keeps repeated runs apart; the Finally block
        ' deletes the file.
        Dim sFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "unsigned-" & Guid.NewGuid().ToString("N") & ".lic")
        IO.File.WriteAllText(sFile, sUnsignedLicence)
        Dim oBefore As Object = InstalledLicence()
        Try
            Using oDialog As New FormInstallLicense()
                oDialog.Show()
                Application.DoEvents()
                Dim oCaptions As List(Of String) = SelectLicenceFile(oDialog, sFile)
                ' Exactly one box follows, captioned "Invalid File". The path still shows in the
                ' text box, no licensee is shown, and the registry value is unchanged, including
                ' when both reads are Nothing.
                Assert.Equal(New String() {"Invalid File"}, oCaptions.ToArray())
                Assert.Equal(sFile, oDialog.LicenseFileTextBox.Text)
                Assert.Equal(String.Empty, oDialog.LicenseeLabel.Text)
            End Using
            Assert.Equal(oBefore, InstalledLicence())
        Finally
            IO.File.Delete(sFile)
        End Try
    End Sub

    <Fact>
    Public Sub SavedKeyThatParsesButDoesNotVerifyLeavesTheTrialExpired()
        TestHost.AnswerPromptsNo()
        Dim oLicence As ProductLicense = ProductLicense.GetInstance()
        ' The XML parses: the buyer and ExpiresOn (read day first) come back. Without a valid
        ' signature, though, UpdateStatus keeps the status at TrialExpired. The instance is shared
        ' by all surfaces, so the loaded XML stays in it for later tests.
        oLicence.LoadFromXml(sUnsignedLicence)
        Assert.Equal("Jane Doe", oLicence.GetLicenseeName())
        Assert.Equal(New DateTime(2030, 12, 31), oLicence.GetExpiryDate())
        Assert.False(oLicence.VerifySignature())
        oLicence.UpdateStatus()
        Assert.Equal(LicensingStatus.TrialExpired, oLicence.GetStatus())
    End Sub

    <Fact>
    Public Sub MalformedLicenceFileGoesThroughLoadFromFilesFailurePath()
        TestHost.AnswerPromptsNo()
        Dim sFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "malformed-" & Guid.NewGuid().ToString("N") & ".lic")
        ' Text that is not XML makes two boxes follow: LoadFromFile's own box with an empty
        ' caption, then the dialog's "Invalid File".
        IO.File.WriteAllText(sFile, "this is no licence")
        Try
            Using oDialog As New FormInstallLicense()
                oDialog.Show()
                Application.DoEvents()
                ' LoadFromFile's own box (its text is a hidden string), then the dialog's refusal.
                Dim oCaptions As List(Of String) = SelectLicenceFile(oDialog, sFile)
                Assert.Equal(New String() {String.Empty, "Invalid File"}, oCaptions.ToArray())
            End Using
            ' The refused text is still held as the licence XML afterwards, and it still does not
            ' verify.
            Assert.Equal("this is no licence", ProductLicense.GetInstance().GetLicenseXml())
            Assert.False(ProductLicense.GetInstance().VerifySignature())
        Finally
            IO.File.Delete(sFile)
        End Try
    End Sub
End Class
