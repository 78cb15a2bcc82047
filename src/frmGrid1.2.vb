Imports BrateTo.CModule
Imports BrateTo.PublicClass
Imports BrateTo.PublicModule

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form
End Class
