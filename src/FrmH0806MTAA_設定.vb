Public Class FrmH0806MTAA_設定
    Inherits System.Windows.Forms.Form
End Class
