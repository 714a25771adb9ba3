Namespace Views
Partial Public NotInheritable Class GlassButton
    Inherits Model.ImageButton

    ''' <summary>
    ''' Created once in the constructor and drawn unscaled by both draw methods, so the icon's own
    ''' pixel size decides how much of the cell it covers.
    ''' </summary>
    Private iconImage As Image

    ''' <summary>
    ''' Holds the button description passed to the constructor; the read-only properties at the end
    ''' of the class return its values.
    ''' </summary>
    Dim mBtnInfo As Model.LauncherButton

    ''' <summary>
    ''' The icon is loaded once here and reused on every paint.
    ''' </summary>
    Public Sub New(ByVal buttonInfo As Model.LauncherButton)
        mBtnInfo = buttonInfo
        iconImage = CreateIconImage(buttonInfo.IconPath)
    End Sub


    ''' <summary>
    ''' Draws a glow that follows the cursor, clipped to the button inset 4 pixels on each side.
    ''' </summary>
    Public Sub FocusDraw(ByVal graphicsObject As Graphics, ByVal mousePosition As Point, ByVal column As Integer, ByVal row As Integer)

        ' Converts the grid cell to pixel coordinates; for example, with a ButtonSize of 48,
        ' column 2 and row 1 give a cell origin of (96, 48).
        Dim ButtonX As Integer = column * Model.GlobalValues.ButtonSize
        Dim ButtonY As Integer = row * Model.GlobalValues.ButtonSize

        Dim btnPath As New Drawing2D.GraphicsPath
        Dim outGradPath As New Drawing2D.GraphicsPath
        Dim inGradPath As New Drawing2D.GraphicsPath

        With graphicsObject
            ' With a ButtonSize of 48 and cell origin (96, 48), this rectangle is (100, 52, 40,
            ' 40), so the glow stops 4 pixels short of the frame edge.
            btnPath.AddRectangle( _
                New Rectangle( _
                    ButtonX + 4, _
                    ButtonY + 4, _
                    Model.GlobalValues.ButtonSize - 8, _
                    Model.GlobalValues.ButtonSize - 8 _
                    ) _
                )
            ' Outer circle of radius ButtonSize around the cursor, fading from lime to
            ' transparent.
            outGradPath.AddArc( _
                    mousePosition.X - Model.GlobalValues.ButtonSize, _
                    mousePosition.Y - Model.GlobalValues.ButtonSize, _
                    Model.GlobalValues.ButtonSize * 2, _
                    Model.GlobalValues.ButtonSize * 2, _
                    0, 360)

            Dim outGrad As Drawing2D.PathGradientBrush
            outGrad = New Drawing2D.PathGradientBrush(outGradPath)
            outGrad.CenterPoint = mousePosition
            outGrad.CenterColor = Color.FromArgb(220, Color.Lime)

            ' A single surround color is used for every point on the circle's edge, and its zero
            ' alpha makes the glow fade to nothing there.
            outGrad.SurroundColors = New Color() {Color.FromArgb(0, Color.White)}

            ' Inner circle of radius ButtonSize / 2, fading from white to transparent lime.
            inGradPath.AddArc( _
                    mousePosition.X - Model.GlobalValues.ButtonSize \ 2, _
                    mousePosition.Y - Model.GlobalValues.ButtonSize \ 2, _
                    Model.GlobalValues.ButtonSize, _
                    Model.GlobalValues.ButtonSize, _
                    0, 360)

            Dim inGrad As Drawing2D.PathGradientBrush
            inGrad = New Drawing2D.PathGradientBrush(inGradPath)
            inGrad.CenterPoint = mousePosition
            inGrad.CenterColor = Color.FromArgb(220, Color.White)
            inGrad.SurroundColors = New Color() {Color.FromArgb(0, Color.Lime)}

            ' Clipping keeps both circles inside the button, since they are larger than it.
            .SetClip(btnPath)
            ' The outer circle is filled first so that the smaller white circle is painted on top
            ' of it and stays visible at the cursor.
            .FillPath(outGrad, outGradPath)
            .FillPath(inGrad, inGradPath)
            ' The clip is reset before the frame and icon are drawn, so they are not cut to the
            ' inset rectangle and cover the full cell.
            .ResetClip()

            ' The brushes and paths are created again on every call, so each one is released here
            ' once its fill is done.
            inGrad.Dispose()
            outGrad.Dispose()
            inGradPath.Dispose()
            outGradPath.Dispose()
            btnPath.Dispose()

            ' The frame is drawn after the glow, so its pixels sit on top of the glow.
            .DrawImage(Model.GlobalValues.SelectFrame, column * Model.GlobalValues.ButtonSize, row * Model.GlobalValues.ButtonSize)

            ' While the left button is held, the icon is shifted 2 pixels, from offset 8 to 10, to
            ' look pressed.
            If Control.MouseButtons = MouseButtons.Left Then
                .DrawImageUnscaled(iconImage, column * Model.GlobalValues.ButtonSize + 10, row * Model.GlobalValues.ButtonSize + 10)
            Else
                .DrawImageUnscaled(iconImage, column * Model.GlobalValues.ButtonSize + 8, row * Model.GlobalValues.ButtonSize + 8)
            End If


        End With
    End Sub

    ''' <summary>
    ''' Draws the same frame and icon as FocusDraw but without the glow, with the icon at offset 8.
    ''' This matches FocusDraw's unpressed position, so the icon does not shift when focus moves
    ''' away without a click.
    ''' </summary>
    Public Sub NonFocusDraw(ByVal graphicsObject As Graphics, ByVal column As Integer, ByVal row As Integer)

        With graphicsObject
            .DrawImage(Model.GlobalValues.SelectFrame, column * Model.GlobalValues.ButtonSize, row * Model.GlobalValues.ButtonSize)
            .DrawImageUnscaled(iconImage, column * Model.GlobalValues.ButtonSize + 8, row * Model.GlobalValues.ButtonSize + 8)
        End With

    End Sub

    ''' <summary>
    ''' Like the properties below it, this returns the matching value from the button description
    ''' without changing it.
    ''' </summary>
    Public ReadOnly Property Title() As String
        Get
            Return Me.mBtnInfo.Title
        End Get
    End Property

    Public ReadOnly Property LinkPath() As String
        Get
            Return Me.mBtnInfo.LinkPath
        End Get
    End Property

    Public ReadOnly Property Argument() As String
        Get

            Return Me.mBtnInfo.Argument
        End Get
    End Property

    Public ReadOnly Property WorkPath() As String
        Get
            Return Me.mBtnInfo.WorkPath
        End Get
    End Property

    Public ReadOnly Property Privilege() As String
        Get
            Return mBtnInfo.Privilege
        End Get
    End Property

End Class
End Namespace
