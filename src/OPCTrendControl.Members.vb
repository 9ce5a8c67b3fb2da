Imports Microsoft.Win32
Imports System.Runtime.Serialization.Formatters.Binary
Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl

#Region " Members "
#Region " VB.NET Form Controls "
#End Region 'VB.NET Form Controls
#End Region 'Members
End Class
