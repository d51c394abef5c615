' Handlers for the main MDI form's image, toolbar and scanning actions, nearly all working on the
' document in the active child window, which the code casts to AnnoView and so expects to be open.
' Some actions open a modal dialog, hand it this form through pparent and refresh the menus when
' it closes. The direct image actions read the child's DIB handle from Tiff.hDib and pass it to a
' late-bound BIDIB or BIIMAGE COM object. If the object returns a non-zero handle, that handle
' replaces the old one and the document is marked dirty. Scanning runs through the BiTwain
' control: Load initializes it, menu items set its Action codes, and its Done event turns each
' acquired DIB into a new document.
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Printing

Imports AxBIPRINTLib
Imports BIPRINTLib
Imports AxBITWAINLib
Imports BITWAINLib
Imports AxBIDISPLib
Imports BIDISPLib
Imports BIIMAGELib

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens FormConvert modally with this form as its parent. UpdateMenu runs only after the
    ''' dialog closes, so the menus reflect whatever the dialog changed.
    ''' </summary>
    Private Sub ToGray()
        Dim formA As FormConvert = New FormConvert
        formA.pparent = Me
        formA.ShowDialog()
        UpdateMenu()
    End Sub


    Private Sub MenuICMonotoGray_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuICMonotoGray.Click
        ToGray()
    End Sub

    ''' <summary>
    ''' Converts the active image through BIDIB's Convert8to24. A zero handle, either on input (no
    ''' image) or on return (the conversion failed), ends the method and leaves the current image
    ''' untouched.
    ''' </summary>
    Private Sub To24Bit()
        Dim oBIDIB As Object
        Dim lDIB As Long
        Dim AnnoCtl As AnnoView

        AnnoCtl = ActiveMdiChild
        lDIB = AnnoCtl.Tiff.hDib

        If lDIB = 0 Then
            Exit Sub
        End If
        ' The object is created by ProgID and used late-bound, so Convert8to24 is resolved at run
        ' time. Setting the variable to Nothing right after the call releases it.
        oBIDIB = CreateObject("BIDIB.BIDIBCtrl.1")
        lDIB = oBIDIB.Convert8to24(lDIB)
        oBIDIB = Nothing

        If lDIB = 0 Then
            Exit Sub
        End If
        ' The new handle is written back to the control before the document is flagged dirty, so
        ' the refreshed menus already see the converted image.
        AnnoCtl.Tiff.hDib = lDIB
        UpdateMenu()
        AnnoCtl.GetDocument().isDirty = True
        Exit Sub
    End Sub
    Private Sub MenuIC8to24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIC8to24.Click
        To24Bit()
    End Sub
    ''' <summary>
    ''' Opens FormHalftone modally with this form as parent, then refreshes the menus, as ToGray
    ''' does.
    ''' </summary>
    Private Sub Halftone()
        Dim formA As FormHalftone = New FormHalftone
        formA.pparent = Me
        formA.ShowDialog()
        UpdateMenu()
    End Sub
    Private Sub MenuIHalftone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIHalftone.Click
        Halftone()
    End Sub
    ''' <summary>
    ''' Opens FormSkew modally with this form as parent and refreshes the menus after it closes.
    ''' </summary>
    Private Sub Skew()
        Dim formA As FormSkew = New FormSkew
        formA.pparent = Me
        formA.ShowDialog()
        UpdateMenu()
    End Sub
    Private Sub Dither()
        ' Create and show the Dither Form.
        Dim formA As FormDither = New FormDither
        formA.pparent = Me
        formA.ShowDialog()
        UpdateMenu()
    End Sub
    Private Sub MenuIDither_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIDither.Click
        Dither()
    End Sub

    ''' <summary>
    ''' Opens FormScale modally with this form as its parent.
    ''' </summary>
    Private Sub ScaleProc()
        Dim formA As FormScale = New FormScale
        formA.pparent = Me
        formA.ShowDialog()
    End Sub
    Private Sub MenuIScale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIScale.Click
        ScaleProc()
    End Sub
    ''' <summary>
    ''' Flips the active image through BIDIB: True selects FlipDIBHorizontal and False selects
    ''' FlipDIBVertical. The wait cursor covers only the COM call and is restored before the
    ''' zero-result check, so it is also reset when the flip returns no handle.
    ''' </summary>
    Private Sub Flip(ByVal bHoriz As Boolean)
        Dim oBIDIB As Object
        Dim lDIB As Long
        Dim AnnoCtl As AnnoView

        AnnoCtl = ActiveMdiChild
        lDIB = AnnoCtl.Tiff.hDib

        If lDIB = 0 Then
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        oBIDIB = CreateObject("BIDIB.BIDIBCtrl.1")
        If bHoriz Then
            lDIB = oBIDIB.FlipDIBHorizontal(lDIB)
        Else
            lDIB = oBIDIB.FlipDIBVertical(lDIB)
        End If
        oBIDIB = Nothing
        Cursor = Cursors.Default

        If lDIB = 0 Then
            Exit Sub
        End If
        AnnoCtl.Tiff.hDib = lDIB
        AnnoCtl.GetDocument().isDirty = True
        Exit Sub
    End Sub
    ''' <summary>
    ''' Toggles the Tiff control's Invert display property rather than producing a new DIB, so the
    ''' document is not marked dirty.
    ''' </summary>
    Private Sub Invert()
        Dim AnnoCtl As AnnoView
        AnnoCtl = ActiveMdiChild
        AnnoCtl.Tiff.Invert = Not AnnoCtl.Tiff.Invert
        ' The handle is tested as a Boolean, so any non-zero hDib counts as a loaded image. Only
        ' then is the control updated and repainted to show the new inversion state.
        If AnnoCtl.Tiff.hDib Then
            AnnoCtl.Tiff.UpdateControl(0, 0, 0, 0)
            AnnoCtl.Tiff.Refresh()
        End If
    End Sub
    Private Sub MenuIInvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
       Invert()
    End Sub
    ''' <summary>
    ''' Rotates the active image through BIDIB. rot selects the call: 1 gives RotateDIB90, 2 gives
    ''' RotateDIB180 and 3 gives RotateDIB270. For example, the Rotate90 toolbar button calls
    ''' Rotate(1). Every caller in this form passes only 1, 2 or 3.
    ''' </summary>
    Private Sub Rotate(ByVal rot As Short)
        Dim oBIDIB As Object
        Dim lDIB As Long
        Dim AnnoCtl As AnnoView

        AnnoCtl = ActiveMdiChild
        lDIB = AnnoCtl.Tiff.hDib

        If lDIB = 0 Then
            Exit Sub
        End If
        oBIDIB = CreateObject("BIDIB.BIDIBCtrl.1")
        Select Case rot
            Case 1
                lDIB = oBIDIB.RotateDIB90(lDIB)
            Case 2
                lDIB = oBIDIB.RotateDIB180(lDIB)
            Case 3
                lDIB = oBIDIB.RotateDIB270(lDIB)
        End Select
        oBIDIB = Nothing
        If lDIB = 0 Then
            Exit Sub
        End If
        AnnoCtl.GetDocument().isDirty = True
        AnnoCtl.Tiff.hDib = lDIB
        ' After the new handle is stored, UpdateControl(0, 0, 0, 0) redraws the control with the
        ' rotated image.
        AnnoCtl.Tiff.UpdateControl(0, 0, 0, 0)

        Exit Sub
    End Sub
    ''' <summary>
    ''' Dispatches on the identity of the clicked button compared with each toolbar field. A button
    ''' matching none of them does nothing. Rotate and Flip receive the same arguments here as from
    ''' the menu handlers.
    ''' </summary>
    Private Sub ToolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) _
            Handles ToolBar.ButtonClick
        If e.Button Is openButton Then
            Open()
        ElseIf e.Button Is saveButton Then
            Save()
        ElseIf e.Button Is printButton Then
            Print()
        ElseIf e.Button Is ShowNormalButton Then
            ShowNormal()
        ElseIf e.Button Is ShowDPIButton Then
            ScaletoDPI()
        ElseIf e.Button Is ShowWidthButton Then
            ShowFittoWidth()
        ElseIf e.Button Is ShowWindowButton Then
            ShowFittoWindow()
        ElseIf e.Button Is ShowCenterButton Then
            CenterImage()
        ElseIf e.Button Is ZoomInButton Then
            ZoomIn()
        ElseIf e.Button Is ZoomoutButton Then
            ZoomOut()
        ElseIf e.Button Is ZoomButton Then
            ZoomImage()
        ElseIf e.Button Is MagnifyButton Then
            Magnify()
        ElseIf e.Button Is PageNextButton Then
            PageForward()
        ElseIf e.Button Is PagePrevButton Then
            PageBackWard()
        ElseIf e.Button Is Rotate90Button Then
            Rotate(1)
        ElseIf e.Button Is Rotate270Button Then
            Rotate(3)
        ElseIf e.Button Is FlipHorButton Then
            Flip(True)
        ElseIf e.Button Is FlipVertButton Then
            Flip(False)
        ElseIf e.Button Is InvertButton Then
            Invert()
        ElseIf e.Button Is DimensionButton Then
            Dimension()
        ElseIf e.Button Is AboutButton Then
            AboutHelp()
        ElseIf e.Button Is ExitButton Then
            ExitApp()
        End If
    End Sub
    ''' <summary>
    ''' Refreshes the menus whenever a different child window becomes active, so menu state follows
    ''' the current document.
    ''' </summary>
    Private Sub Form1_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        UpdateMenu()
    End Sub
    ''' <summary>
    ''' ScanInit results of 0 and 14 both count as success and let loading continue. Result 12 gets
    ''' its own message, and any other value gets the generic message. In every failing case the
    ''' control's Action is set to 3 and this form closes.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim nRes As Integer
        nRes = BiTwain.ScanInit()
        If (nRes = 0) Or (nRes = 14) Then
            Return
        End If
        If nRes = 12 Then  'no file
            MessageBox.Show("The BiTiff.dll is missing.", "Image SDK", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Error inicializing BiTwain.dll.", "Image SDK", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        'Reset the dbitwaincontrol
        BiTwain.Action = 3  ' image return action
        Me.Close()
    End Sub
    ''' <summary>
    ''' Writes Action 3, the same value Load writes on failure, before Action 1 starts source
    ''' selection.
    ''' </summary>
    Private Sub MenuSelectTWAIN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSelectTWAIN.Click
        BiTwain.Action = 3  ' image return action
        BiTwain.Action = 1  ' select source
    End Sub

    ''' <summary>
    ''' FileAcquire is cleared before acquisition starts. The acquired image is handled in
    ''' BiTwain_Done, not returned here.
    ''' </summary>
    Private Sub MenuAcquire_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAcquire.Click
        BiTwain.FileAcquire = ""
        BiTwain.Action = 2  ' acquire
    End Sub
    ''' <summary>
    ''' Only a positive hDibOutput is used. When no child window is open, EnableItems runs first.
    ''' The DIB then becomes a new document titled "Untitled", and the menus are refreshed.
    ''' </summary>
    Private Sub BiTwain_Done(ByVal sender As System.Object, ByVal e As AxBITWAINLib._DBiTwainEvents_DoneEvent) Handles BiTwain.Done
        If e.hDibOutput > 0 Then
            If (ActiveMdiChild Is Nothing) Then
                EnableItems()
            End If
            Dim doc As AnnoDoc = CreateDocument()
            doc.SetDIB(e.hDibOutput, "Untitled")
            UpdateMenu()
        End If
    End Sub
    ''' <summary>
    ''' Shows the control's error text in a warning box. No image or document state changes.
    ''' </summary>
    Private Sub BiTwain_TwError(ByVal sender As System.Object, ByVal e As AxBITWAINLib._DBiTwainEvents_TwErrorEvent) Handles BiTwain.TwError
        MsgBox(e.errorStr, MsgBoxStyle.Exclamation)
    End Sub
    Private Sub MenuIInvert_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIInvert.Click
        Invert()
    End Sub
    Private Sub MenuIR180_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIR180.Click
        Rotate(2)
    End Sub
    Private Sub MenuIR90_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIR90.Click
        Rotate(1)
    End Sub
    Private Sub MenuIR270_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIR270.Click
        Rotate(3)
    End Sub
    Private Sub MenuIFHoriz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIFHoriz.Click
        Flip(True)
    End Sub
    Private Sub MenuIFVert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIFVert.Click
        Flip(False)
    End Sub

    Private Sub MenuTools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuTools.Click

    End Sub

    ''' <summary>
    ''' This handler and MenuDispersed_Click open the same DitherNew dialog and differ only in mode,
    ''' True here and False there.
    ''' </summary>
    Private Sub MenuClustered_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuClustered.Click
        Dim formA As DitherNew = New DitherNew
        formA.pparent = Me
        formA.mode = True
        formA.ShowDialog()
        UpdateMenu()
    End Sub

    Private Sub MenuDispersed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDispersed.Click
        Dim formA As DitherNew = New DitherNew
        formA.pparent = Me
        formA.mode = False
        formA.ShowDialog()
        UpdateMenu()
    End Sub

    ''' <summary>
    ''' Uses the same steps as To24Bit, but with &gt; 0 checks. When no image is loaded, lDIB stays
    ''' 0 and both blocks are skipped. When Convert32BitDIBTo24Bit returns 0, the old handle stays
    ''' in place.
    ''' </summary>
    Private Sub MenuIC32to24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIC32to24.Click
        Dim oBIDIB As Object
        Dim lDIB As Long
        Dim AnnoCtl As AnnoView

        AnnoCtl = ActiveMdiChild
        lDIB = AnnoCtl.Tiff.hDib
        If lDIB > 0 Then
            Me.Cursor = Cursors.WaitCursor
            oBIDIB = CreateObject("BIDIB.BIDIBCtrl.1")
            lDIB = oBIDIB.Convert32BitDIBTo24Bit(lDIB)
            oBIDIB = Nothing
            Me.Cursor = Cursors.Default
        End If
        If lDIB > 0 Then
            AnnoCtl.Tiff.hDib = lDIB
            UpdateMenu()
            AnnoCtl.GetDocument().isDirty = True
        End If
    End Sub

    ''' <summary>
    ''' Applies BIIMAGE's ColorBrightnessContrast with the arguments 0, 0 and True, showing a wait
    ''' cursor during the call. A positive result replaces the image and marks the document dirty.
    ''' </summary>
    Private Sub MenuIBriContrast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIBriContrast.Click
        Dim oBI As Object
        Dim lDIB As Long
        Dim AnnoCtl As AnnoView

        AnnoCtl = ActiveMdiChild
        lDIB = AnnoCtl.Tiff.hDib

        If lDIB > 0 Then
            Me.Cursor = Cursors.WaitCursor
            oBI = CreateObject("BIIMAGE.BIImageCtrl.1")
            lDIB = oBI.ColorBrightnessContrast(lDIB, 0, 0, True)
            oBI = Nothing
            Me.Cursor = Cursors.Default
        End If
        If lDIB > 0 Then
            AnnoCtl.Tiff.hDib = lDIB
            UpdateMenu()
            AnnoCtl.GetDocument().isDirty = True
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Desaturate receives the normal display mode and this form's window handle as an Int32 along
    ''' with the DIB. The result is applied only when it is positive.
    ''' </summary>
    Private Sub MenuIDesaturate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIDesaturate.Click
        Dim oBI As Object
        Dim lDIB As Long
        Dim AnnoCtl As AnnoView

        AnnoCtl = ActiveMdiChild
        lDIB = AnnoCtl.Tiff.hDib

        If lDIB > 0 Then
            oBI = CreateObject("BIIMAGE.BIImageCtrl.1")
            lDIB = oBI.Desaturate(lDIB, enumDisplayModes.dmDispNormal, Me.Handle.ToInt32())
            oBI = Nothing
        End If
        If lDIB > 0 Then
            AnnoCtl.Tiff.hDib = lDIB
            UpdateMenu()
            AnnoCtl.GetDocument().isDirty = True
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' GammaCorrection is called with 100, 100 and 100 plus the display mode and this form's
    ''' handle. Afterwards, the component's last error is checked for hscDisplayError, which shows a
    ''' warning. That check does not stop a positive returned handle from being applied.
    ''' </summary>
    Private Sub MenuIGammaCorrection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIGammaCorrection.Click
        Dim oBI As Object
        Dim lDIB As Long
        Dim AnnoCtl As AnnoView

        AnnoCtl = ActiveMdiChild
        lDIB = AnnoCtl.Tiff.hDib

        If lDIB > 0 Then
            oBI = CreateObject("BIIMAGE.BIImageCtrl.1")
            lDIB = oBI.GammaCorrection(lDIB, 100, 100, 100, enumDisplayModes.dmDispNormal, Me.Handle.ToInt32())
            If (oBI.GetLastColorConvertError() = ColorConvertErrors.hscDisplayError) Then
                MsgBox("The BIDlgs.dll does not exists.", MsgBoxStyle.Exclamation)
            End If

            oBI = Nothing
        End If
        If lDIB > 0 Then
            AnnoCtl.Tiff.hDib = lDIB
            UpdateMenu()
            AnnoCtl.GetDocument().isDirty = True
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same flow as gamma correction, using ColorHueSaturation with zero for all five adjustment
    ''' arguments. It shows the same warning on hscDisplayError and applies any positive result.
    ''' </summary>
    Private Sub MenuIHSI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIHSI.Click
        Dim oBI As Object
        Dim lDIB As Long
        Dim AnnoCtl As AnnoView

        AnnoCtl = ActiveMdiChild
        lDIB = AnnoCtl.Tiff.hDib

        If lDIB > 0 Then
            oBI = CreateObject("BIIMAGE.BIImageCtrl.1")
            lDIB = oBI.ColorHueSaturation(lDIB, 0, 0, 0, 0, 0, enumDisplayModes.dmDispNormal, Me.Handle.ToInt32())
            If (oBI.GetLastColorConvertError() = ColorConvertErrors.hscDisplayError) Then
                MsgBox("The BIDlgs.dll does not exists.", MsgBoxStyle.Exclamation)
            End If

            oBI = Nothing
        End If
        If lDIB > 0 Then
            AnnoCtl.Tiff.hDib = lDIB
            UpdateMenu()
            AnnoCtl.GetDocument().isDirty = True
        End If
        Exit Sub
    End Sub

End Class
