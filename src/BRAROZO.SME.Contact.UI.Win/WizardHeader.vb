' Shows a wizard step heading. Step and Title together build Label1's caption, Text goes straight
' to Label2, and Image is shown in PictureBox1.
Imports System.ComponentModel

Public Class WizardHeader

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private mStep As Integer
    Private mTitle As String
    Private mImage As Image

    Public Property [Step]() As Integer
        Get
            Return mStep
        End Get
        Set(ByVal Value As Integer)
            mStep = Value
            ' Both setters rebuild the whole caption from the two stored values, so the order they
            ' are set in doesn't matter; Step 2 with Title "Address" gives "Step 2 - Address".
            Label1.Text = "Step " & mStep.ToString & " - " & mTitle
        End Set
    End Property

    Public Property Title() As String
        Get
            Return mTitle
        End Get
        Set(ByVal Value As String)
            mTitle = Value
            Label1.Text = "Step " & mStep.ToString & " - " & mTitle
        End Set
    End Property
    ''' <summary>
    ''' These attributes show the inherited Text in the designer's Appearance group and save it, so
    ''' the description can be set at design time.
    ''' </summary>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Category("Appearance")> _
    Public Overrides Property Text() As String
        Get
            Return Label2.Text
        End Get
        Set(ByVal Value As String)
            Label2.Text = Value
        End Set
    End Property

    Public Property Image() As Image
        Get
            Return mImage
        End Get
        Set(ByVal Value As Image)
            mImage = Value
            PictureBox1.Image = Image
        End Set
    End Property
End Class
