Imports System.Xml.XPath
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Ribbon
Imports ZALTETIX.Common

Partial Public Class mainForm
    Inherits C1.Win.C1Ribbon.C1RibbonForm


#Region " Members "

#End Region

End Class
