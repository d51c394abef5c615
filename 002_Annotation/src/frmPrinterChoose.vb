Imports System.Drawing.Printing

''' <summary>
''' Lets the user choose one of the installed printers. pDev is the chosen printer's place in the
''' installed list, counted from 1; 0 means none was chosen and the default printer prints.
''' </summary>
Public Class frmPrinterChoose
    Inherits System.Windows.Forms.Form
    Public pDev As Long

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub Shows()
        For Each name As String In PrinterSettings.InstalledPrinters
            comboBox1.Items.Add(name)
        Next
        If comboBox1.Items.Count > 0 Then
            comboBox1.SelectedIndex = 0
        End If
        If ShowDialog() = DialogResult.OK And comboBox1.SelectedIndex >= 0 Then
            pDev = comboBox1.SelectedIndex + 1
        Else
            comboBox1.SelectedIndex = -1
        End If
    End Sub
End Class
