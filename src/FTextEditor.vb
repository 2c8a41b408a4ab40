' A Windows Forms text editor that opens, edits, saves and prints plain text held in the txtText
' box. The open file's state is kept in strFileName and the box's Modified flag. NewFile, the Open
' handler and form closing all call OkToTrash first, which may go through SaveFileDlg and
' SaveFile. One PrintDocument is shared by the print, preview and page setup dialogs: Print or
' PrintPreview fills strPrintText and the page counters, then OnPrintPage uses up the text one
' page at a time and resets those counters after the last page. Most actions catch their
' exceptions and pass them to MExceptionHandler.
Option Explicit On 
Option Strict On

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing.Printing
Imports System.Globalization

Public Class FTextEditor

#Region " Construction "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' OnPrintPage is attached here, and all three dialogs get the same document, so margins
        ' from page setup and printer choices from the print dialog apply to both printing and
        ' preview.
        AddHandler prndoc.PrintPage, AddressOf Me.OnPrintPage
        setdlg.Document = prndoc
        predlg.Document = prndoc
        prndlg.Document = prndoc
        ' The range defaults to the whole document, from page 1 to the dialog's MaximumPage.
        prndlg.PrinterSettings.FromPage = 1
        prndlg.PrinterSettings.ToPage = prndlg.PrinterSettings.MaximumPage

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Class Level Variables "

    Dim prndoc As New PrintDocument
    Dim predlg As New PrintPreviewDialog
    Dim prndlg As New PrintDialog
    Dim setdlg As New PageSetupDialog

    ''' <summary>
    ''' strPrintText holds the text still to be printed, and OnPrintPage cuts printed characters off
    ''' its front. iStartPage and iNumpages set the requested range, and iPageNumber is the 1-based
    ''' page now being produced.
    ''' </summary>
    Dim strPrintText As String
    Dim iStartPage, iNumpages, iPageNumber As Integer

    ''' <summary>
    ''' Nothing or an empty string means the text has never been saved; SaveFileDlg and FileTitle
    ''' also treat a one-character name as no name.
    ''' </summary>
    Protected strFileName As String

#End Region

#Region " Methods "

    ''' <summary>
    ''' Nothing changes if the user cancels the save prompt. Clearing undo and Modified makes the
    ''' empty buffer count as unchanged, so a following New or Close will not prompt.
    ''' </summary>
    Private Sub NewFile()
        Try
            If (Not OkToTrash()) Then
                Return
            End If

            txtText.Clear()
            txtText.ClearUndo()
            txtText.Modified = False
            strFileName = Nothing

            MakeCaption()
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

    ''' <summary>
    ''' If the file can't be opened, the message is shown and the current text and name stay as they
    ''' were. If reading fails, the reader is still closed by Finally, but the exception goes to the
    ''' caller, which is the Open handler's Catch.
    ''' </summary>
    Protected Sub LoadFile(ByVal strFileName As String)
        Dim file As StreamReader

        Try
            file = New StreamReader(strFileName)
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Text Editor", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return
        End Try

        Try
            txtText.Text = file.ReadToEnd()
        Finally
            file.Close()
        End Try
        ' Me. is needed because the parameter has the same name as the field.
        Me.strFileName = strFileName
        MakeCaption()
        ' The caret moves to the start, and undo history is cleared so Undo cannot bring back the
        ' previous file's text.
        txtText.SelectionStart = 0
        txtText.SelectionLength = 0
        txtText.Modified = False
        txtText.ClearUndo()
    End Sub

    ''' <summary>
    ''' Overwrites the whole file with the text in UTF-16 (Encoding.Unicode). Modified is cleared
    ''' only when the write succeeds, and SaveFileDlg's return value depends on that.
    ''' </summary>
    Private Sub SaveFile()
        Try
            Dim file As New StreamWriter(strFileName, False, System.Text.Encoding.Unicode)
            Try
                file.Write((txtText.Text))
            Finally
                file.Close()
            End Try
            txtText.Modified = False
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the user picked a file and the save cleared Modified. Cancelling
    ''' returns False, and so does a failed save, so OkToTrash then keeps the text. If the Catch
    ''' runs, the function ends with no Return and gives the Boolean default, False.
    ''' </summary>
    Private Function SaveFileDlg() As Boolean
        Try
            Dim Dlg As New SaveFileDialog()

            ' With no usable name, the dialog starts with the pattern "*.txt" in its file name
            ' box.
            If Not strFileName Is Nothing AndAlso strFileName.Length > 1 Then
                Dlg.FileName = strFileName
            Else
                Dlg.FileName = "*.txt"
            End If

            Dlg.Filter = "Text File (*.txt)|*.txt"
            Dlg.AddExtension = True
            Dlg.InitialDirectory = MStart.Workspace.AppSettings.TextFilesFolder
            If Dlg.ShowDialog() = DialogResult.OK Then
                strFileName = Dlg.FileName()
                SaveFile()
                ' The caption is set to the full path here, while MakeCaption shows only the file
                ' name.
                Me.Text = "Text Editor - " + strFileName
                Dim activity As CActivity
                ' Every activity in the workspace is told to refresh its data files after the
                ' save.
                For Each activity In MStart.Workspace.Activities
                    activity.RefreshDataFiles()
                Next
                Return Not txtText.Modified
            Else
                Return False
            End If
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Function

    Protected Sub MakeCaption()
        Text = "Text Editor - " + FileTitle()
    End Sub

    Protected Function FileTitle() As String
        ' StrComp treats Nothing as an empty string, so this check fails for both Nothing and "".
        ' For example, "C:\docs\a.txt" gives "a.txt" and Nothing gives "Untitled".
        If StrComp(strFileName, Nothing) <> 0 AndAlso strFileName.Length > 1 Then
            Return Path.GetFileName(strFileName)
        End If
        Return "Untitled"
    End Function

    ''' <summary>
    ''' True means the caller may discard the current text. Unmodified text returns True with no
    ''' prompt; Yes returns the result of the save dialog, No returns True and Cancel returns False.
    ''' An exception returns the default, False.
    ''' </summary>
    Protected Function OkToTrash() As Boolean
        Try
            If (Not txtText.Modified) Then
                Return True
            End If
            Select Case MessageBox.Show(String.Concat("The text in the " + FileTitle(), " file has changed." & vbLf & vbLf & "Do you want to save the changes?"), "Text Editor", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                Case DialogResult.Yes
                    Return (SaveFileDlg())
                Case DialogResult.No
                    Return True
                Case DialogResult.Cancel
                    Return False
            End Select
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Function

    Private Sub OnPrintPage(ByVal obj As Object, _
ByVal ppea As System.Drawing.Printing.PrintPageEventArgs)
        Try
            Dim g As Graphics = ppea.Graphics
            ' Mono's printer graphics place text in points but lines in hundredths of an inch, so
            ' there the page is drawn as a picture at three times the size, as the worksheets
            ' print, and the picture is printed.
            Dim objSheet As Bitmap = Nothing
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                ' The page is drawn on a bitmap three times the page size, and ScaleTransform(3,
                ' 3) lets the code below keep using page coordinates.
                objSheet = New Bitmap(ppea.PageBounds.Width * 3, ppea.PageBounds.Height * 3)
                g = Graphics.FromImage(objSheet)
                g.Clear(Color.White)
                g.ScaleTransform(3, 3)
            End If
            Dim fnt As Font = txtText.Font
            Dim fHeight As Single = fnt.GetHeight(g)
            Dim sfmt As New StringFormat
            Dim rectPrint As RectangleF

            ' If the clip starts off the page, the margins are used as they are. Otherwise they
            ' are shifted by half the unprintable border so they are measured from the printable
            ' area's origin. For example, a page 850 wide with a visible width of 800 turns a left
            ' margin of 100 into 75.
            If (g.VisibleClipBounds.X < 0) Then
                rectPrint = CType(ppea.MarginBounds, System.Drawing.RectangleF)
            Else
                rectPrint = New RectangleF(ppea.MarginBounds.Left - ((ppea.PageBounds.Width - g.VisibleClipBounds.Width) / 2), ppea.MarginBounds.Top - ((ppea.PageBounds.Height - g.VisibleClipBounds.Height) / 2), ppea.MarginBounds.Width, ppea.MarginBounds.Height)
            End If
            ' A negative vertical inflate trims two line heights from both the top and the bottom
            ' of the margin box.
            Dim rectText As RectangleF = RectangleF.Inflate(rectPrint, 0, -2 * fHeight)
            ' The height is cut to whole lines so no partial line is drawn at the bottom. For
            ' example, a height of 900 with fHeight 18.4 becomes 826.4 after inflating, which fits
            ' 44 lines and gives 809.6.
            Dim nLines As Integer = CType(Math.Floor(CType(rectText.Height / fHeight, Double)), Integer)

            rectText.Height = nLines * fHeight

            Dim nChars, nLines2 As Integer

            ' Word trimming ends each page at a word boundary, and MeasureString reports in nChars
            ' how many characters fit in the same box.
            sfmt.Trimming = StringTrimming.Word

            ' Pages before the first page of a chosen range are measured and dropped, not printed.
            Do While iPageNumber < iStartPage AndAlso strPrintText.Length > 0
                ' Each skipped page is measured with the same box and format as a printed page, so
                ' page breaks match those of a full print.
                g.MeasureString(strPrintText, fnt, rectText.Size, sfmt, nChars, nLines2)
                strPrintText = strPrintText.Substring(nChars)
                iPageNumber = iPageNumber + 1
            Loop

            ' If no charactes remain, cancel pagination. 
            If (strPrintText.Length = 0) Then
                ' Cancelling stops the job when nothing is left to print, for example when
                ' FromPage lies past the end of the text.
                ppea.Cancel = True
                Return
            End If

            ' Print the next selection of characters to the current page. 
            g.DrawString(strPrintText, fnt, Brushes.Black, _
            rectText, sfmt)

            ' If word wrap is enabled, determine the actual number of 
            ' characters that were printed. 
            If (txtText.WordWrap) Then
                ' Measuring again with the same box and format makes nChars the count DrawString
                ' placed on this page.
                g.MeasureString(strPrintText, fnt, rectText.Size, _
                sfmt, nChars, nLines2)
            End If

            If objSheet IsNot Nothing Then
                ' The bitmap's own Graphics is released before the bitmap is scaled back to page
                ' size on the real printer Graphics.
                g.Dispose()
                ppea.Graphics.DrawImage(objSheet, 0, 0, ppea.PageBounds.Width, ppea.PageBounds.Height)
                objSheet.Dispose()
            End If

            ' Truncate the printed portion of the text, and test for 
            ' additional pages of text. 
            strPrintText = strPrintText.Substring(nChars)

            iPageNumber = iPageNumber + 1
            ' Another page is requested only while text remains and the page is inside the range.
            ' With pages 2 to 3, iStartPage is 2 and iNumpages is 2: page 1 is skipped, page 2 is
            ' drawn (3 < 4, more pages), and page 3 is drawn (4 < 4 fails, so printing stops).
            ppea.HasMorePages = (strPrintText.Length > 0) AndAlso _
            (iPageNumber < iStartPage + iNumpages)

            If Not ppea.HasMorePages Then
                ' The reset lets a later pass through the same document, such as printing from the
                ' preview window, start again from the whole text.
                strPrintText = txtText.Text
                iStartPage = 1
                iNumpages = prndlg.PrinterSettings.MaximumPage
                iPageNumber = 1
            End If
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

    Private Sub Print()
        Try
            ' The Selection choice is offered only when some text is selected.
            prndlg.AllowSelection = txtText.SelectionLength > 0

            ' Mono's print dialog and preview keep the controller they give the shared document (the
            ' preview's own, or the one before wrapped in a status window), so each starts it anew.
            prndoc.PrintController = New StandardPrintController
            If prndlg.ShowDialog() = DialogResult.OK Then
                ' The window caption becomes the document name.
                prndoc.DocumentName = Text

                Select Case prndlg.PrinterSettings.PrintRange

                    Case PrintRange.AllPages
                        strPrintText = txtText.Text
                        iStartPage = 1
                        iNumpages = prndlg.PrinterSettings.MaximumPage

                    Case PrintRange.Selection
                        strPrintText = txtText.SelectedText
                        iStartPage = 1
                        iNumpages = prndlg.PrinterSettings.MaximumPage

                    Case PrintRange.SomePages
                        strPrintText = txtText.Text
                        iStartPage = prndlg.PrinterSettings.FromPage
                        ' The page count is inclusive: pages 2 to 5 give 5 - 2 + 1 = 4.
                        iNumpages = prndlg.PrinterSettings.ToPage - iStartPage + 1

                End Select

                ' Counting starts at 1 here so the skip loop in OnPrintPage drops pages before
                ' iStartPage.
                iPageNumber = 1
                prndoc.Print()
            End If
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Preview always covers the whole text, and it renders its pages through OnPrintPage. Any
    ''' exception shows a printer-access message rather than going to MExceptionHandler.
    ''' </summary>
    Private Sub PrintPreview()
        Try
            prndoc.DocumentName = Text
            prndoc.PrintController = New StandardPrintController
            strPrintText = txtText.Text
            iStartPage = 1
            iNumpages = prndlg.PrinterSettings.MaximumPage
            iPageNumber = 1
            predlg.ShowDialog()
        Catch Ex As Exception
            MessageBox.Show("An error occurred while trying to load the document for Print Preview. Make sure you currently have access to a printer. A pinter must be connected and accessible for Print Preview to work.", Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PageSetup()
        Try
            ' Margins are held in hundredths of an inch. In metric regions they are multiplied by
            ' 2.54 before the dialog is shown, so a top margin of 100 becomes 254.
            If (RegionInfo.CurrentRegion.IsMetric) Then
                setdlg.PageSettings.Margins.Top = CType((setdlg.PageSettings.Margins.Top * 2.54), Int32)
                setdlg.PageSettings.Margins.Bottom = CType(setdlg.PageSettings.Margins.Bottom * 2.54, Int32)
                setdlg.PageSettings.Margins.Left = CType(setdlg.PageSettings.Margins.Left * 2.54, Int32)
                setdlg.PageSettings.Margins.Right = CType(setdlg.PageSettings.Margins.Right * 2.54, Int32)
            End If

            ' And evaluates both sides, so the dialog is shown in every region. On cancel in a
            ' metric region, the values are divided back, so 254 returns to 100; on OK they are
            ' kept as the dialog left them.
            If setdlg.ShowDialog <> DialogResult.OK And (RegionInfo.CurrentRegion.IsMetric) Then
                setdlg.PageSettings.Margins.Top = CType(setdlg.PageSettings.Margins.Top / 2.54, Int32)
                setdlg.PageSettings.Margins.Bottom = CType(setdlg.PageSettings.Margins.Bottom / 2.54, Int32)
                setdlg.PageSettings.Margins.Left = CType(setdlg.PageSettings.Margins.Left / 2.54, Int32)
                setdlg.PageSettings.Margins.Right = CType(setdlg.PageSettings.Margins.Right / 2.54, Int32)
            End If
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

    Private Sub ExitEditor()
        Try
            ' Close raises Closing, which runs OkToTrash and may cancel the close.
            Close()
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

    Private Sub Undo()
        Try
            txtText.Undo()
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

    Private Sub Cut()
        Try
            ' The selected text goes onto the clipboard, then the selection is removed.
            Clipboard.SetDataObject(CType(txtText.SelectedText, Object))
            txtText.SelectedText = ""
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

    Private Sub Copy()
        Try
            Clipboard.SetDataObject(CType(txtText.SelectedText, Object))
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

    Private Sub Paste()
        Try
            ' Setting SelectedText replaces the selection with the clipboard text, or inserts it
            ' at the caret when nothing is selected.
            txtText.SelectedText = CStr(Clipboard.GetDataObject().GetData(DataFormats.Text))
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

    Private Sub Delete()
        Try
            txtText.SelectedText = ""
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

    Private Sub SelectAll()
        Try
            txtText.SelectAll()
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

#End Region

#Region " Event Handlers "

    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        NewFile()
    End Sub

    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        Try
            If (Not OkToTrash()) Then
                Return
            End If

            Dim Dlg As New OpenFileDialog()

            Dlg.Filter = "Text File (*.txt)|*.txt"
            Dlg.FileName = "*.txt"

            If Dlg.ShowDialog() = DialogResult.OK Then
                LoadFile(Dlg.FileName())
            End If
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        ' A file with no name goes through the Save As dialog; a named file is overwritten without
        ' asking.
        If strFileName Is Nothing OrElse strFileName.Length = 0 Then
            SaveFileDlg()
        Else
            SaveFile()
        End If
    End Sub

    Private Sub mnuFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAs.Click
        SaveFileDlg()
    End Sub

    Private Sub mnuFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
        Print()
    End Sub

    Private Sub mnuFilePrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrintPreview.Click
        PrintPreview()
    End Sub

    Private Sub mnuFilePageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePageSetup.Click
        PageSetup()
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        ExitEditor()
    End Sub

    Private Sub mnuEditUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditUndo.Click
        Undo()
    End Sub

    Private Sub mnuEditCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCut.Click
        Cut()
    End Sub

    Private Sub mnuEditCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCopy.Click
        Copy()
    End Sub

    Private Sub mnuEditPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPaste.Click
        Paste()
    End Sub

    Private Sub mnuEditDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDelete.Click
        Delete()
    End Sub

    Private Sub mnuEditSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditSelectAll.Click
        SelectAll()
    End Sub

    Private Sub FTextEditor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' Closing is cancelled when the user cancels the save prompt or the save fails.
            e.Cancel = Not OkToTrash()
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

    Private Sub FTextEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' This font is also the one OnPrintPage uses to print.
            txtText.Font = MUtilities.GetSafeFont("Times New Roman", 12, FontStyle.Regular)
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

    Private Sub mnuHelpHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpHelp.Click
        Try
            ' The help path is the application's startup folder followed by the workspace's
            ' HelpFile, opened at the editor's topic.
            Help.ShowHelp(Me, Application.StartupPath & MStart.Workspace.HelpFile, HelpNavigator.Topic, "/Text_Editor.htm")
        Catch Ex As Exception
            MExceptionHandler.HandleException(Me.Name, Ex)
        End Try
    End Sub

#End Region

End Class
