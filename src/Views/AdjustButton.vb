Namespace Views
''' <summary>
''' The setup form's editable button: the six fields of one launcher entry, and its icon for the
''' grid, read by ReadImage.
''' </summary>
Public NotInheritable Class AdjustButton
    Inherits Model.ImageButton

    Public Property Name As String
    Public Property Title As String
    Public Property LinkPath As String
    Public Property Argument As String
    Public Property WorkPath As String
    Public Property IconPath As String

    ''' <summary>
    ''' Loads the icon of IconPath the way GlassButton does. It is Nothing when none was found.
    ''' </summary>
    Public Sub ReadImage()
        mIconImage = CreateIconImage(IconPath)
    End Sub

    Public ReadOnly Property IconImage As Image
        Get
            Return mIconImage
        End Get
    End Property

    Private mIconImage As Image
End Class
End Namespace
