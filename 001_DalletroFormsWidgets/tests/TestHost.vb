Imports System.Windows.Forms

''' <summary>
''' What the tests share: a surface on a shown form, and a user who answers the licence prompts No.
''' </summary>
Friend Module TestHost
    Private oAnswerer As System.Threading.Timer

    ''' <summary>The captions of the message boxes answered, in order.</summary>
    Friend ReadOnly colAnsweredCaptions As New List(Of String)

    ''' <summary>
    ''' Closes every message box that opens, as a user clicking No (or OK) would.
    ''' </summary>
    Friend Sub AnswerPromptsNo()
        If oAnswerer IsNot Nothing Then Return
        oAnswerer = New System.Threading.Timer(Sub()
                                  For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                      ' A box whose window is not made yet, or already gone, is answered on a later tick.
                                      If oForm.GetType().FullName.Contains("MessageBox") AndAlso oForm.IsHandleCreated Then
                                          Try
                                              oForm.BeginInvoke(New MethodInvoker(Sub()
                                                                                      If oForm.DialogResult = DialogResult.None Then
                                                                                          colAnsweredCaptions.Add(oForm.Text)
                                                                                          oForm.DialogResult = DialogResult.No
                                                                                      End If
                                                                                  End Sub))
                                          Catch ex As InvalidOperationException
                                          End Try
                                      End If
                                  Next
                              End Sub, Nothing, 200, 200)
    End Sub

    ''' <summary>Runs the message loop, as the program's would, until fDone or two seconds.</summary>
    Friend Sub PumpUntil(ByVal fDone As Func(Of Boolean))
        Dim oWatch As Stopwatch = Stopwatch.StartNew()
        While Not fDone() AndAlso oWatch.ElapsedMilliseconds < 2000
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
    End Sub

    ''' <summary>
    ''' A HostSurface on a shown form, its main container docked to fill, as the demo joins them.
    ''' </summary>
    Friend Function NewSurface(ByVal oMain As ContainerBase, Optional ByVal oSize As Size = Nothing) As HostSurface
        AnswerPromptsNo()
        Dim oForm As New Form()
        oForm.ClientSize = If(oSize.IsEmpty, New Size(300, 200), oSize)
        Dim oSurface As New HostSurface()
        oSurface.Dock = DockStyle.Fill
        oSurface.MainContainer = oMain
        oForm.Controls.Add(oSurface)
        oForm.Show()
        Application.DoEvents()
        Return oSurface
    End Function

    ''' <summary>
    ''' Runs a widget's own layout, as its first paint would before drawing.
    ''' </summary>
    Friend Sub LayOut(ByVal oWidget As WidgetBase)
        Using oBitmap As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(oBitmap)
            GetType(WidgetBase).GetMethod("InternalLayout", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oWidget, New Object() {g})
        End Using
    End Sub

    ''' <summary>Paints a widget on a bitmap of one colour as the surface's paint would.</summary>
    Friend Function PaintOn(ByVal oWidget As WidgetBase, ByVal iWidth As Integer, ByVal iHeight As Integer, Optional ByVal eBack As KnownColor = KnownColor.Magenta) As Bitmap
        Dim oBitmap As Bitmap = SolidImage(iWidth, iHeight, Color.FromKnownColor(eBack))
        Using g As Graphics = Graphics.FromImage(oBitmap)
            oWidget.OnPaint(New PaintWidgetArgs(g, New Rectangle(0, 0, iWidth, iHeight), ToolkitManager.GetInstance().Renderer))
        End Using
        Return oBitmap
    End Function

    Friend Function SolidImage(ByVal iWidth As Integer, ByVal iHeight As Integer, ByVal oColor As Color) As Bitmap
        Dim oBitmap As New Bitmap(iWidth, iHeight)
        Using g As Graphics = Graphics.FromImage(oBitmap)
            g.Clear(oColor)
        End Using
        Return oBitmap
    End Function

    Friend Function MouseAt(ByVal x As Integer, ByVal y As Integer, Optional ByVal eButton As MouseButtons = MouseButtons.Left) As MouseEventArgs
        Return New MouseEventArgs(eButton, 1, x, y, 0)
    End Function
End Module
