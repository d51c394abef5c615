Imports AxBITWAINLib
Imports AxBIDISPLib
Imports AxBIPRINTLib
Imports BIDISPLib
Imports BIIMAGELib

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

End Class
