' Exposes load-step start, stop and interval settings as shared properties kept under those key
' names in one shared LvIniFile, read with fallbacks of 0, 100 and 20 and written back as text.
Option Compare Text

Public Class clsIniParameter

    Private Shared _iniFile As New LvIniFile
    Public Shared Property LoadStepStart() As Double
        Get
            Return _iniFile.GetDouble("LoadStepStart", 0)
        End Get
        Set(ByVal value As Double)
            _iniFile.WriteString("LoadStepStart", value.ToString)
        End Set
    End Property
    Public Shared Property LoadStepStop() As Double
        Get
            Return _iniFile.GetDouble("LoadStepStop", 100)
        End Get
        Set(ByVal value As Double)
            _iniFile.WriteString("LoadStepStop", value.ToString)
        End Set
    End Property
    Public Shared Property LoadStepInterval() As Double
        Get
            Return _iniFile.GetDouble("LoadStepInterval", 20)
        End Get
        Set(ByVal value As Double)
            _iniFile.WriteString("LoadStepInterval", value.ToString)
        End Set
    End Property
    Public Sub New()
        ' Sets the section on the shared file object, so it applies to every instance and to the
        ' shared properties alike.
        _iniFile.Section = "default"
    End Sub
End Class
