' Stand-in for DevExpress.XtraEditors, which can't be had here: the types this library uses, as plain
' System.Windows.Forms controls.
Namespace DevExpress.XtraEditors
    Public Class XtraUserControl
        Inherits System.Windows.Forms.UserControl
    End Class
End Namespace
