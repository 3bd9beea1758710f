' Shows a dialog that asks the user for one of four load directions and hands the choice back
' through LoadDirection. The constructor stores the starting direction. Load then checks the
' matching radio button. Every radio button's CheckedChanged event runs one shared handler, which
' turns the sender's Tag into a direction and overwrites the same field. Option Compare Text makes
' the Tag string matches case-insensitive.
Option Compare Text

Public Class frmSelectDirection
    Private _loadDirection As clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION


    Private Sub optTensionOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optTensionOnly.CheckedChanged, optCompressionOnly.CheckedChanged, optTension.CheckedChanged, optCompression.CheckedChanged
        Dim rb As System.Windows.Forms.RadioButton = CType(sender, System.Windows.Forms.RadioButton)
        ' Only the tags "co", "tu" and "cu" are matched. Any other tag, including a missing one,
        ' falls through to TensionOnly.
        Select Case rb.Tag
            Case "co"
                _loadDirection = clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.CompressionOnly
            Case "tu"
                _loadDirection = clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.TensionOfUniversal
            Case "cu"
                _loadDirection = clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.CompressionOfUniversal
            Case Else
                _loadDirection = clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.TensionOnly
        End Select
    End Sub

    Private Sub frmSelectDirection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Checking a button here raises CheckedChanged, which writes the matching direction back
        ' into the field. A value outside the four cases leaves every button unchecked and the
        ' field unchanged.
        Select Case _loadDirection
            Case clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.TensionOnly
                optTensionOnly.Checked = True
            Case clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.CompressionOnly
                optCompressionOnly.Checked = True
            Case clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.TensionOfUniversal
                optTension.Checked = True
            Case clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.CompressionOfUniversal
                optCompression.Checked = True
        End Select
    End Sub

    Public Property LoadDirection() As clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION
        Get
            Return _loadDirection
        End Get
        Set(ByVal Value As clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION)
            _loadDirection = Value
        End Set
    End Property

    ''' <summary>
    ''' The direction must be stored before the form is shown, because Load reads it to pick the
    ''' initial button.
    ''' </summary>
    Public Sub New(ByVal loadDir As clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _loadDirection = loadDir
    End Sub
End Class
