Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form
End Class
End Namespace
