' Shows the current launcher page as a grid of glass buttons and launches the clicked entry.
' OnLoad applies the glass effect first, then builds the button grid and sizes the client area,
' and only then positions the form beside the taskbar near the cursor, because positioning reads
' the final Width and Height. Mouse movement repaints the form, and each paint highlights the
' button under the cursor. Clicking starts that button's target process. Losing focus at any other
' time exits the application.
Imports Launcher7.Model
Imports System.Runtime.InteropServices

Namespace Views
Partial Public NotInheritable Class ButtonFrame

    <DllImport("dwmapi.dll")> _
    Private Shared Function DwmIsCompositionEnabled(ByRef pfEnabled As Integer) As Integer
    End Function

    <DllImport("dwmapi.dll")> _
    Private Shared Function DwmEnableBlurBehindWindow(ByVal hwnd As IntPtr, _
            ByRef pBlurBehind As Win32.DWM_BLURBEHIND) As Integer
    End Function

    <DllImport("dwmapi.dll")> _
    Private Shared Function DwmExtendFrameIntoClientArea(ByVal hdc As IntPtr, _
            ByRef marInset As Win32.MARGINS) As Integer
    End Function

    <DllImport("user32.dll")> _
    Private Shared Function FindWindow( _
        ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    <DllImport("user32.dll")> _
    Private Shared Function GetWindowRect( _
        ByVal hwnd As IntPtr, ByRef lpRect As Win32.RECT) As Integer
    End Function

    ''' <summary>
    ''' Last button the tooltip was shown for. It is compared by reference, so the tooltip appears
    ''' only when the hovered button changes.
    ''' </summary>
    Dim prevButton As GlassButton

    ''' <summary>
    ''' Indexed (column, row). Nothing marks an empty cell, which painting and clicking skip.
    ''' </summary>
    Private glassBtn As GlassButton(,)

    Public Sub New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        GlassSetting()
        SettingResource(GlobalValues.CurrentPage)
        FrameLocationSetting(Me)
    End Sub

    ''' <summary>
    ''' A horizontal taskbar is detected when it starts at 0 and reaches the primary screen's right
    ''' edge. The form is then centred on the cursor's X and kept on screen, 5 px off the bar.
    ''' Example: screen width 1920, form width 300, cursor X 1850 gives 1700, which is clamped to
    ''' 1620.
    ''' </summary>
    Private Sub FrameLocationSetting(ByVal moveForm As Form)

        Dim shellTray As IntPtr = FindWindow("Shell_TrayWnd", String.Empty)

        ' Win32API を使用して,タスクバーの存在する画面と座標を入手
        Dim trayRct As Win32.RECT = New Win32.RECT
        ' The result is ignored. If no taskbar is found, trayRct stays all zero and the vertical
        ' branch places the form at X = 5.
        GetWindowRect(shellTray, trayRct)


        ' フォームの表示座標を保持する変数を宣言(x:座標,y:座標)
        Dim FormPosX As Integer   '（ｘ座標）
        Dim FormPosY As Integer   '（ｙ座標）

        Dim screenRect As Rectangle = Screen.PrimaryScreen.Bounds
        If trayRct.Left = 0 AndAlso trayRct.Right = screenRect.Right Then
            FormPosX = Control.MousePosition.X - moveForm.Width \ 2
            If FormPosX < screenRect.Left Then
                FormPosX = 0
            End If
            If FormPosX + moveForm.Width > screenRect.Right Then
                FormPosX = screenRect.Right - moveForm.Width
            End If
            ' A bar at the top puts the form below it, and any other horizontal bar puts it above.
            If trayRct.Top = 0 Then
                FormPosY = trayRct.Bottom + 5
            Else
                FormPosY = trayRct.Top - moveForm.Height - 5
            End If
        Else
            FormPosY = Control.MousePosition.Y - moveForm.Height \ 2
            If FormPosY < screenRect.Top Then
                FormPosY = 0
            End If
            If FormPosY + moveForm.Height > screenRect.Bottom Then
                FormPosY = screenRect.Bottom - moveForm.Height
            End If
            If trayRct.Left = 0 Then
                FormPosX = trayRct.Right + 5
            Else
                FormPosX = trayRct.Left - moveForm.Width - 5
            End If
        End If

        moveForm.Location = New Point(FormPosX, FormPosY)

    End Sub

    ''' <summary>
    ''' Example: a page of 4 columns by 2 rows with ButtonSize 48 gives a 192×96 client area and a
    ''' 4×2 array.
    ''' </summary>
    Private Sub SettingResource(ByVal pPage As LauncherPage)
        Me.Text = pPage.Title
        Me.ClientSize = New Size(pPage.ColumnCt * GlobalValues.ButtonSize, pPage.RowCt * GlobalValues.ButtonSize)
        ReDim glassBtn(pPage.ColumnCt - 1, pPage.RowCt - 1)
        For row As Integer = 0 To pPage.RowCt - 1
            For column As Integer = 0 To pPage.ColumnCt - 1
                If Not (pPage(column, row) Is Nothing) Then
                    glassBtn(column, row) = New GlassButton(pPage(column, row))
                End If
            Next
        Next

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' The cursor is read at paint time, so invalidations from move and leave always see its
        ' current position.
        Dim mousePos As Point = Me.PointToClient(Control.MousePosition)

        ' GetLength(1) counts rows and GetLength(0) counts columns.
        For row As Integer = 0 To glassBtn.GetLength(1) - 1
            For column As Integer = 0 To glassBtn.GetLength(0) - 1
                If Not glassBtn(column, row) Is Nothing Then
                    PaintButton(e, mousePos, column, row)
                End If
            Next
        Next

        ' Glass is reapplied after every paint.
        GlassSetting()
    End Sub

    ''' <summary>
    ''' i is the column and j the row. The cell is 1 px smaller than ButtonSize, so neighbouring
    ''' cells share no edge pixel.
    ''' </summary>
    Private Sub PaintButton(ByVal e As System.Windows.Forms.PaintEventArgs, ByVal pos As Point, ByVal i As Integer, ByVal j As Integer)

        Dim bRect As Rectangle = New Rectangle( _
                                    i * GlobalValues.ButtonSize, _
                                    j * GlobalValues.ButtonSize, _
                                    GlobalValues.ButtonSize - 1, _
                                    GlobalValues.ButtonSize - 1 _
                                    )

        ' Highlighting happens only while the form has focus.
        If Me.Focused AndAlso bRect.Contains(pos) Then
            glassBtn(i, j).FocusDraw(e.Graphics, pos, i, j)
            '' 一つ前と異なっているか確認
            If prevButton IsNot glassBtn(i, j) Then
                prevButton = glassBtn(i, j)

                ' The tooltip is placed at the cell's left edge, 24 px below the row's bottom.
                Me.msgToolTip.Show(glassBtn(i, j).Title, Me, i * GlobalValues.ButtonSize, (j + 1) * GlobalValues.ButtonSize + 24)

            End If
        Else
            glassBtn(i, j).NonFocusDraw(e.Graphics, i, j)
        End If
    End Sub

    Private Sub GlassSetting()
        ' The DWM calls run only on Windows major version 6 and later, where dwmapi.dll exists.
        If Environment.OSVersion.Version.Major < 6 Then Return

        Dim compEnabled As Integer
        DwmIsCompositionEnabled(compEnabled)
        If compEnabled = 1 Then
            'フォームを全体ガラス化
            Dim mar As New Win32.MARGINS(0, 0, 0, 0)
            DwmExtendFrameIntoClientArea(Me.Handle, mar)

            'ぼかし効果をフォーム全体にかける
            Dim bb As New Win32.DWM_BLURBEHIND
            ' DWM_BB_ENABLE tells DWM to read only fEnable, and fEnable turns the blur on.
            bb.dwFlags = &H1
            bb.fEnable = &H1
            DwmEnableBlurBehindWindow(Me.Handle, bb)

        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' Repainting moves the highlight with the cursor.
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        ' Repainting clears the highlight once the cursor has left.
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' While detached, focus lost during the launch, such as to the error message box, does not
        ' exit the application.
        RemoveHandler Me.LostFocus, AddressOf ButtonFrame_LostFocus

        ' Integer division maps pixels to cells. Example: ButtonSize 48 and X 100 give column 2.
        Dim buttonX As Integer = e.X \ GlobalValues.ButtonSize
        Dim buttonY As Integer = e.Y \ GlobalValues.ButtonSize

        If buttonX >= 0 AndAlso buttonX < glassBtn.GetLength(0) _
            AndAlso buttonY >= 0 AndAlso buttonY < glassBtn.GetLength(1) _
            AndAlso Not glassBtn(buttonX, buttonY) Is Nothing Then
            Try
                Dim proc As Process = New Process
                Dim btn As GlassButton = glassBtn(buttonX, buttonY)
                With proc.StartInfo()
                    .FileName = btn.LinkPath
                    .Arguments = btn.Argument
                    .WorkingDirectory = btn.WorkPath
                    ' The comparison is exact and case-sensitive. The runas verb requests
                    ' elevation.
                    If btn.Privilege = "Administrator" Then
                        .Verb = "runas"
                    End If
                End With
                proc.Start()
            Catch ex As Exception
                ' Any start failure, including a cancelled elevation prompt, is shown as a message
                ' and the form stays open.
                MessageBox.Show(ex.Message)
            End Try
            Me.Invalidate()
        End If
        ' Reattaching restores exit-on-focus-loss after the click is handled.
        AddHandler Me.LostFocus, AddressOf ButtonFrame_LostFocus
    End Sub

    Private Sub ButtonFrame_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ' Closing the form can raise LostFocus again. While detached, that cannot call
        ' Application.Exit a second time.
        RemoveHandler Me.LostFocus, AddressOf ButtonFrame_LostFocus
        Application.Exit()
    End Sub

End Class
End Namespace
