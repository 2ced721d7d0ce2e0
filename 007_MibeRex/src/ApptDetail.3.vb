Partial Public Class ApptDetail
    Inherits System.Windows.Forms.Form

End Class
