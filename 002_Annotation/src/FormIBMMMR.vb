''' <summary>Asks for the IBM MMR compression of a saved file; nCompType is the TIFF compression code.</summary>
Public Class FormIBMMMR
    Inherits FormCCITT

    Public Sub New()
        MyBase.New()
        Text = "IBM MMR Compression"
        RBGroup31D.Text = "Modified Huffman (1D)"
        RBGroup32D.Text = "Modified READ (2D)"
        RBGroup4.Text = "Modified Modified READ"
        RBGroup4.Checked = True
    End Sub
End Class
