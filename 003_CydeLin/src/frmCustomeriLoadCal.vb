Public Class frmCustomeriLoadCal
    Inherits System.Windows.Forms.Form
End Class
