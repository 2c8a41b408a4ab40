Imports System.IO
Imports System.Xml

''' <summary>
''' Picks a quotation or riddle from the collections (.vqr) in the riddles folder. The caller puts
''' the current text in LabelSelection; after OK, LabelSelection holds the choice.
''' </summary>
Public Class FQuotationSelector

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Lists the collections of the riddles folder and opens the one named by RiddlesFile, or
    ''' else the first.
    ''' </summary>
    Private Sub FQuotationSelector_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            lstItems.Font = MUtilities.GetSafeFont("Verdana", 8.25F, FontStyle.Regular)
            LabelSelection.Font = MUtilities.GetSafeFont("Verdana", 8.25F, FontStyle.Regular)
            Dim strFolder As String = MStart.Workspace.AppSettings.RiddlesFolder
            If String.IsNullOrEmpty(strFolder) OrElse Not Directory.Exists(strFolder) Then Exit Sub
            Dim strFiles() As String = Directory.GetFiles(strFolder, "*.vqr")
            Array.Sort(strFiles)
            For Each strFile As String In strFiles
                cboCollections.Items.Add(Path.GetFileNameWithoutExtension(strFile))
            Next
            If cboCollections.Items.Count = 0 Then Exit Sub
            Dim intCurrent As Integer = -1
            If Not String.IsNullOrEmpty(MStart.Workspace.AppSettings.RiddlesFile) Then
                intCurrent = cboCollections.Items.IndexOf(Path.GetFileNameWithoutExtension(MStart.Workspace.AppSettings.RiddlesFile))
            End If
            cboCollections.SelectedIndex = Math.Max(intCurrent, 0)
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the list with column 0 of the collection's first table. A file with no items (no
    ''' table) leaves the list empty.
    ''' </summary>
    Private Sub cboCollections_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCollections.SelectedIndexChanged
        Try
            Cursor.Current = Cursors.WaitCursor
            lstItems.BeginUpdate()
            lstItems.Items.Clear()
            Dim strFilePath As String = Path.Combine(MStart.Workspace.AppSettings.RiddlesFolder, CStr(cboCollections.SelectedItem) & ".vqr")
            Dim objDataSet As New DataSet()
            Dim objReaderSettings As New XmlReaderSettings
            ' External DTDs and entities are not loaded while the collection is read.
            objReaderSettings.DtdProcessing = DtdProcessing.Ignore
            objReaderSettings.XmlResolver = Nothing
            Using objReader As XmlReader = XmlReader.Create(strFilePath, objReaderSettings)
                objDataSet.ReadXml(objReader)
            End Using
            If objDataSet.Tables.Count > 0 Then
                For Each objRow As DataRow In objDataSet.Tables(0).Rows
                    Dim strText As String = objRow.Item(0).ToString
                    If strText.Trim <> String.Empty Then lstItems.Items.Add(strText)
                Next
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(Me.Name, ex)
        Finally
            lstItems.EndUpdate()
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub lstItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstItems.SelectedIndexChanged
        If lstItems.SelectedIndex >= 0 Then LabelSelection.Text = CStr(lstItems.SelectedItem)
    End Sub

    ''' <summary>
    ''' A double-click takes the item and closes as OK.
    ''' </summary>
    Private Sub lstItems_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstItems.DoubleClick
        If lstItems.SelectedIndex >= 0 Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

End Class
