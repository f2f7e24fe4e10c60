Partial Friend Class QDuLocalImages
    Inherits System.Windows.Forms.UserControl
#Region "Construction and destruction"
    ''' <summary>
    ''' LocalImageList and its images exist only after InitializeComponent has run.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub
#End Region 'Construction and destruction
End Class
