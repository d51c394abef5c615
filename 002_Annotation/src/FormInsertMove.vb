''' <summary>
''' Dialog that collects a 1-based source and destination page for a move in the active AnnoView,
''' plus a fast-mode choice. On load it reads the view's page count and current image to prefill
''' both boxes and show the allowed range. On OK it parses and range-checks each number, rejects
''' equal values, and then stores the results in the public fields before setting DialogResult. Any
''' failed check shows a message, focuses the offending box and leaves the dialog open. pparent must
''' be set before the form loads.
''' </summary>
Public Class FormInsertMove
    Inherits System.Windows.Forms.Form
    Public pparent As Form1
    Public m_ImageFrom As Integer
    Public m_ImageTo As Integer
    Public m_bIsFast As Boolean
    Private Sub FormInsertMove_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ptmpView As AnnoView = pparent.ActiveMdiChild

        labMovFrom.Text = "(1.." + Trim(ptmpView.m_nNumOfPages) + ")"
        labMovTo.Text = "(1.." + Trim(ptmpView.m_nNumOfPages) + ")"

        ' Adds 1 to m_nCurrentImage for display, so an index of 0 shows as 1. The To box defaults
        ' to the last page.
        editMovFrom.Text = Trim(ptmpView.m_nCurrentImage + 1)
        editMovTo.Text = Trim(ptmpView.m_nNumOfPages)

        RBFast.Checked = True
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim ptmpView As AnnoView
        Dim strMsg As String

        ptmpView = pparent.ActiveMdiChild


        ' Check the from image number
        Try
            ' Empty, non-numeric or overflowing text, such as "3a", throws here. The Catch turns
            ' that into the same range message.
            m_ImageFrom = Convert.ToInt32(editMovFrom.Text, 10)
        Catch
            strMsg = "Please enter an integer between 1 and " + Convert.ToString(ptmpView.m_nNumOfPages) + "."
            MessageBox.Show(strMsg, "Image SDK", MessageBoxButtons.OK)
            editMovFrom.Focus()
            Exit Sub
        End Try

        ' The range is inclusive: with 5 pages, 1 and 5 pass, while 0 and 6 are rejected.
        If m_ImageFrom < 1 Or m_ImageFrom > ptmpView.m_nNumOfPages Then
            strMsg = "Please enter an integer between 1 and " + Convert.ToString(ptmpView.m_nNumOfPages) + "."
            MessageBox.Show(strMsg, "Image SDK", MessageBoxButtons.OK)
            editMovFrom.Focus()
            Exit Sub
        End If


        ' Check the to image number
        Try
            m_ImageTo = Convert.ToInt32(editMovTo.Text, 10)
        Catch
            strMsg = "Please enter an integer between 1 and " + Convert.ToString(ptmpView.m_nNumOfPages) + "."
            MessageBox.Show(strMsg, "Image SDK", MessageBoxButtons.OK)
            editMovTo.Focus()
            Exit Sub
        End Try

        If m_ImageTo < 1 Or m_ImageTo > ptmpView.m_nNumOfPages Then
            strMsg = "Please enter an integer between 1 and " + Convert.ToString(ptmpView.m_nNumOfPages) + "."
            MessageBox.Show(strMsg, "Image SDK", MessageBoxButtons.OK)
            editMovTo.Focus()
            Exit Sub
        End If

        ' A move onto its own position is refused, and focus returns to From.
        If m_ImageFrom = m_ImageTo Then
            strMsg = "Image 'from position' and 'to position' must be different !"
            MessageBox.Show(strMsg, "Image SDK", MessageBoxButtons.OK)
            editMovFrom.Focus()
            Exit Sub
        End If

        If RBFast.Checked = True Then
            m_bIsFast = True
        Else
            m_bIsFast = False
        End If
        ' This is reached only after every check passes, so the public fields already hold
        ' validated values.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
