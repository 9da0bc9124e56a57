Option Strict Off
Option Explicit On
Imports CommonVB.ComFile
Imports AccessLog.ComLogFile
Imports CommonVB.ComMod
Imports CommonVB.Constants
Imports ReadWriteXML.ComXML
Imports ReadWriteXML.Constants

Partial Public Class frmAirBackRestore
    Inherits System.Windows.Forms.Form
#Region "部品宣言"
#End Region
End Class
