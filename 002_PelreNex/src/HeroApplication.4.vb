Imports HEROClass.DataDic
Imports HEROClass.HeroApplication
Imports HEROClass

Partial Public Class HeroApplication
    Inherits System.Windows.Forms.Form

#Region " Tool Bar Buttons "
#End Region

#Region " Application Menu "
#End Region


#Region " Menu 3/26/09"
#End Region

#Region "  Menu Change password Task #1593 9/15/2009"
#End Region
#Region "Data Port - Export - Import - 11/09/2010"
#End Region
#Region "Fax Menu Item implementation"
    'added variables for fax functionality
#End Region
End Class
