Partial Public Class HeroApplication
    Inherits System.Windows.Forms.Form

#Region " Menu & Tool Bar Items "

#End Region

End Class
