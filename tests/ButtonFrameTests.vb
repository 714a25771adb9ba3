Imports Launcher7.Model
Imports Launcher7.Views

''' <summary>
''' Drives the launcher popup through its protected handlers and checks what it paints, what its
''' clicks start, and that it closes when it loses the focus.
''' </summary>
Public Class ButtonFrameTests
    <Fact>
    Public Sub PopupStartsProgramsShowsErrorsAndClosesWhenFocusLeaves()
        Using profile As New TestProfile()
            Dim mark As String = Path.Combine(profile.Folder, "clicked")
            ' The first button runs a shell that creates a marker file; the second names a program
            ' that does not exist, so clicking it must report an error.
            profile.Start(<Buttons>
                              <%= TestProfile.Button("touch", "/bin/sh", "/bin/sh", "-c ""touch " & mark & """") %>
                              <%= TestProfile.Button("missing", "/no/such/program", "") %>
                          </Buttons>,
                          TestProfile.Setting(
                              <Page Name="0" X_cnt="2" Y_cnt="1" Title="Tools">
                                  <Row><Column>touch</Column><Column>missing</Column></Row>
                              </Page>))
            GlobalValues.CurrentPage = GlobalValues.Page("0")
            Dim frame As New ButtonFrame()
            frame.Show()
            Application.DoEvents()
            ' Two columns and one row of 64-pixel buttons give 128 by 64.
            Assert.Equal(New Size(128, 64), frame.ClientSize)
            ' Each icon is drawn in its cell, an empty icon path's too; the glass stays clear around them.
            Using shot As Bitmap = TestProfile.Snapshot(frame)
                Assert.Equal(255, shot.GetPixel(32, 32).A)
                Assert.Equal(255, shot.GetPixel(64 + 32, 32).A)
                Assert.Equal(0, shot.GetPixel(5, 32).A)
            End Using

            Click(frame, 0)
            Dim waited As Integer = 0
            ' The program starts on its own, so the test polls for the marker file in 50 ms steps
            ' for up to 5 seconds.
            While Not File.Exists(mark) AndAlso waited < 5000
                Threading.Thread.Sleep(50)
                waited += 50
            End While
            Assert.True(File.Exists(mark))

            ' The error box is closed as soon as it shows.
            Dim errorBox As Form = Nothing
            ' Click(frame, 1) is expected to return only after the error box is gone, so this
            ' timer, ticking while the box is shown, finds the box and closes it.
            Dim timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    ' Any open form other than the popup is taken to be the error box.
                    errorBox = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot frame)
                    If errorBox IsNot Nothing Then
                        ' The timer is disposed before the box is closed so that it cannot fire
                        ' again.
                        timer.Dispose()
                        errorBox.Close()
                    End If
                End Sub
            timer.Start()
            Click(frame, 1)
            Assert.NotNull(errorBox)

            ' With the focus, the button under the mouse glows.
            frame.Focus()
            Application.DoEvents()
            Assert.True(frame.Focused)
            ' With the mouse over the first cell, the edge pixel at x 5 turns visible there, while
            ' the same spot in the second cell stays clear.
            Cursor.Position = frame.PointToScreen(New Point(32, 32))
            Using shot As Bitmap = TestProfile.Snapshot(frame)
                Assert.NotEqual(0, shot.GetPixel(5, 32).A)
                Assert.Equal(0, shot.GetPixel(64 + 5, 32).A)
            End Using

            ' Focus going to another program: the frame still holds it while it closes.
            TestProfile.Raise(frame, "OnLostFocus", EventArgs.Empty)
            Application.DoEvents()
            Assert.True(frame.IsDisposed)
        End Using
    End Sub

    Private Sub Click(ByVal frame As ButtonFrame, ByVal column As Integer)
        ' The point (column * 64 + 20, 20) lies inside that column's 64-pixel cell.
        TestProfile.Raise(frame, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, column * 64 + 20, 20, 0))
    End Sub
End Class
