' Base class for a printable worksheet. It owns the header, footer and document settings, the page
' collection and the print objects, and derived activities supply drawing and generation through
' the Overridable members, which do nothing here. Change events from the header and footer parts
' reach DocumentRefresh, and LoadingProperties is raised around bulk assignments so those events
' are ignored until the batch is done. Pages are built by AddPage from the printer's page
' settings, then laid out in the order header, footer, work area, because the work area is sized
' from the other two. Settings go to an indented XML file whose sections SaveDataToXML writes and
' LoadCommonActivitySettings and ApplyGlobalFormatting read back by name. Printing hooks
' PrintDoc's PrintPage event to PrintPages, which walks the pages with shared counters and renders
' each one through PageDraw.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Base for each activity. Members such as Draw, Generate and GetPropertyGrid are empty here, so a
''' plain CActivity draws no body and has no property grid, and PropertyGridSaveLayout returns at
''' once when it is given no grid.
''' </summary>
Public Class CActivity

#Region "Declarations"

    ''' <summary>
    ''' Passed to MExceptionHandler.HandleException from each Catch that reports an error, so the
    ''' handler can tell which class raised it.
    ''' </summary>
    Private m_strModuleName As String = "CActivity"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Page and printer settings saved by reflection. SaveDataToXML writes each public property
    ''' except those typed Font or Color, and ReadDocumentProperties sets them back by name.
    ''' GetPrintSettings copies them into PrintDoc, and both PageSetup and GetPrintSettings write
    ''' paper sizes back into them.
    ''' </summary>
    Public DocumentProperties As New CDocumentProperties
    ''' <summary>
    ''' While True, DocumentGenerate, DocumentRefresh and SelectGridItem do nothing, so a batch of
    ''' assignments does not refresh or regenerate once per property. It is a plain flag, not a
    ''' count: each method here that raises it lowers it again when it finishes, whatever value it
    ''' had before. CheckBadWords does not consult it.
    ''' </summary>
    Public LoadingProperties As Boolean = False
    ''' <summary>
    ''' Expandable property-grid entries with their expanded state, in the order the grid is walked.
    ''' PropertyGridSaveLayout rebuilds it from the grid and ReadPropertyGridItems appends to it
    ''' from a file. PropertyGridLayout replays it by position, and SelectPropertyGridItem acts only
    ''' while it is non-empty.
    ''' </summary>
    Public PropGridItems As New CPropGridItemCollection
    ''' <summary>
    ''' Assigned outside this class; CloseActivity disposes it and clears the reference.
    ''' </summary>
    Public PageGraphics As Graphics

    ''' <summary>
    ''' The constructor attaches this class's handlers to the part objects held by this instance. An
    ''' object assigned later through the Headers setter is not wired by this class, so its change
    ''' events do not reach DocumentRefresh unless whoever assigns it wires them.
    ''' </summary>
    Private _headers As New CHeadersProperties

    ''' <summary>
    ''' Description comes from System.ComponentModel and is shown as the property's help text in a
    ''' PropertyGrid. The order value 50 sits just below the 51 given to Footers.
    ''' </summary>
    <PropGridX.PropertyOrderAttribute(50), _
    Description("Expand to view the options for the headers."), _
    PropGridX.DisplayNameAttribute("Headers")> _
    Public Property Headers() As CHeadersProperties
        Get
            Return _headers
        End Get
        Set(ByVal value As CHeadersProperties)
            _headers = value
        End Set
    End Property

    ''' <summary>
    ''' Like the headers, the footer parts are wired in New: FirstPageFooter and SubPageFooter each
    ''' forward refresh events from themselves, their Fields and their Line.
    ''' </summary>
    Private _footers As New CFootersProperties

    <PropGridX.DisplayNameAttribute("Footers"), _
    Description("Expand to view the options for the footers."), _
    PropGridX.PropertyOrderAttribute(51)> _
    Public Property Footers() As CFootersProperties
        Get
            Return _footers
        End Get
        Set(ByVal value As CFootersProperties)
            _footers = value
        End Set
    End Property

    Private _intIndex As Int32 = 0

    ''' <summary>
    ''' Browsable(False) keeps this and the other bookkeeping properties of this class out of a
    ''' PropertyGrid, leaving Headers and Footers as the only properties declared here that the grid
    ''' lists. Public fields such as DocumentProperties are never listed by a PropertyGrid, since it
    ''' shows properties only.
    ''' </summary>
    <Browsable(False)> _
    Public Property Index() As Int32
        Get
            Return _intIndex
        End Get
        Set(ByVal value As Int32)
            _intIndex = value
        End Set
    End Property

    Private _strKey As String = String.Empty

    <Browsable(False)> _
    Public Property Key() As String
        Get
            Return _strKey
        End Get
        Set(ByVal value As String)
            _strKey = value
        End Set
    End Property

    ''' <summary>
    ''' Cleared by Save and SaveAs after a successful write; nothing in this class sets it to True.
    ''' </summary>
    Private _blnActivityIsDirty As Boolean = False

    <Browsable(False)> _
    Public Property ActivityIsDirty() As Boolean
        Get
            Return _blnActivityIsDirty
        End Get
        Set(ByVal Value As Boolean)
            _blnActivityIsDirty = Value
        End Set
    End Property

    ''' <summary>
    ''' Lower-cased to name the per-activity settings file in SaveActivitySettings, and written as
    ''' the Activity element of each file saved here.
    ''' </summary>
    Private _strActivityName As String = String.Empty

    <Browsable(False)> _
    Public Property ActivityName() As String
        Get
            Return _strActivityName
        End Get
        Set(ByVal Value As String)
            _strActivityName = Value
        End Set
    End Property

    ''' <summary>
    ''' SaveAs sets it to the file-name part of the chosen path, and compares it with the titles of
    ''' the other open activities to refuse a second worksheet with the same file name.
    ''' </summary>
    Private _strActivityTitle As String = String.Empty

    <Browsable(False)> _
    Public Property ActivityTitle() As String
        Get
            Return _strActivityTitle
        End Get
        Set(ByVal value As String)
            _strActivityTitle = value
        End Set
    End Property

    ''' <summary>
    ''' Empty until a path is chosen. Save treats empty as the signal to ask for one, and a path
    ''' whose file no longer exists also goes through SaveAs.
    ''' </summary>
    Private _strActivityFilePath As String = String.Empty

    <Browsable(False)> _
    Public Property ActivityFilePath() As String
        Get
            Return _strActivityFilePath
        End Get
        Set(ByVal value As String)
            _strActivityFilePath = value
        End Set
    End Property

    Private _strActivityFileName As String = String.Empty

    <Browsable(False)> _
    Public Property ActivityFileName() As String
        Get
            Return _strActivityFileName
        End Get
        Set(ByVal value As String)
            _strActivityFileName = value
        End Set
    End Property

#End Region

#Region "Variables"

    ''' <summary>
    ''' Print-job cursor shared by Print and PrintPages: m_intPageNumber is the zero-based index of
    ''' the next page to draw and m_intPagesToPrint counts what is left, falling by one or two per
    ''' page depending on the range.
    ''' </summary>
    Private m_intPageNumber, m_intPagesToPrint As Integer
    ''' <summary>
    ''' The range text taken from the print form, matched against "All pages", "Odd pages" and "Even
    ''' pages"; any other text is handled like All pages.
    ''' </summary>
    Private m_strPagesToPrint As String
    ''' <summary>
    ''' Its DefaultPageSettings give AddPage the page geometry, so GetPrintSettings or PageSetup has
    ''' to run before pages are added for the layout to follow the chosen paper and margins.
    ''' </summary>
    Public PrintDoc As New Printing.PrintDocument
    Private PrintDialog As New PrintDialog
    ''' <summary>
    ''' Kept for the life of the activity, so the PageSettings it holds after one PageSetup call are
    ''' still attached on the next.
    ''' </summary>
    Private PageSetupDialog As New PageSetupDialog

    ''' <summary>
    ''' Index 0 is laid out with the first-page header and footer and each later index with the
    ''' subsequent-page ones. AddPage appends at the end and SetupDocument trims back to index 0.
    ''' </summary>
    Private _objPages As New CPageCollection

    <Browsable(False)> _
    Public Property Pages() As CPageCollection
        Get
            Return _objPages
        End Get
        Set(ByVal value As CPageCollection)
            _objPages = value
        End Set
    End Property

    Private _objBounds As New CBounds

    <Browsable(False)> _
    Public Property MyBounds() As CBounds
        Get
            Return _objBounds
        End Get
        Set(ByVal value As CBounds)
            _objBounds = value
        End Set
    End Property

    Private _sngZoom As Single = 0.4

    <Browsable(False)> _
    Public Property Zoom() As Single
        Get
            Return _sngZoom
        End Get
        Set(ByVal value As Single)
            _sngZoom = value
        End Set
    End Property

    Private _intCurrentPage As Int32 = 0

    <Browsable(False)> _
    Public Property CurrentPage() As Int32
        Get
            Return _intCurrentPage
        End Get
        Set(ByVal value As Int32)
            _intCurrentPage = value
        End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Wires each header and footer part's DocumentRefresh event to this instance, and the header
    ''' Fields' SelectGridItem events to the grid selector; footer Fields raise only refreshes here.
    ''' DocumentGenerate and CheckBadWords are not wired in this constructor.
    ''' </summary>
    Public Sub New()

        AddHandler Headers.FirstPageHeader.DocumentRefresh, AddressOf DocumentRefresh
        AddHandler Headers.FirstPageHeader.Fields.DocumentRefresh, AddressOf DocumentRefresh
        AddHandler Headers.FirstPageHeader.Fields.SelectGridItem, AddressOf SelectGridItem
        AddHandler Headers.FirstPageHeader.Lines.DocumentRefresh, AddressOf DocumentRefresh
        AddHandler Headers.FirstPageHeader.Title.DocumentRefresh, AddressOf DocumentRefresh
        AddHandler Headers.FirstPageHeader.Instructions.DocumentRefresh, AddressOf DocumentRefresh
        AddHandler Headers.FirstPageHeader.Quotation.DocumentRefresh, AddressOf DocumentRefresh
        AddHandler Headers.FirstPageHeader.HeaderPicture.DocumentRefresh, AddressOf DocumentRefresh

        AddHandler Headers.SubPageHeader.DocumentRefresh, AddressOf DocumentRefresh
        AddHandler Headers.SubPageHeader.Fields.DocumentRefresh, AddressOf DocumentRefresh
        AddHandler Headers.SubPageHeader.Fields.SelectGridItem, AddressOf SelectGridItem
        AddHandler Headers.SubPageHeader.Line.DocumentRefresh, AddressOf DocumentRefresh

        AddHandler Footers.FirstPageFooter.DocumentRefresh, AddressOf DocumentRefresh
        AddHandler Footers.FirstPageFooter.Fields.DocumentRefresh, AddressOf DocumentRefresh
        AddHandler Footers.FirstPageFooter.Line.DocumentRefresh, AddressOf DocumentRefresh

        AddHandler Footers.SubPageFooter.DocumentRefresh, AddressOf DocumentRefresh
        AddHandler Footers.SubPageFooter.Fields.DocumentRefresh, AddressOf DocumentRefresh
        AddHandler Footers.SubPageFooter.Line.DocumentRefresh, AddressOf DocumentRefresh

    End Sub

#End Region

#Region "Document Procedures"

    ''' <summary>
    ''' Event handler for generate requests. It calls Generate unless a load is in progress, so
    ''' settings applied while loading do not rebuild the content on each assignment.
    ''' </summary>
    Public Sub DocumentGenerate(ByVal sender As Object, ByVal e As DocumentGenerateEventArgs)
        If Not LoadingProperties Then
            Generate()
        End If
    End Sub

    ''' <summary>
    ''' Runs the subclass's Refresh for each part change, except while LoadingProperties is True;
    ''' the loaders apply many values in a row, and each one would otherwise trigger its own
    ''' refresh.
    ''' </summary>
    Public Sub DocumentRefresh(ByVal sender As Object, ByVal e As DocumentRefreshEventArgs)
        If Not LoadingProperties Then
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Moves the grid selection to the entry whose label the event names, using the grid the
    ''' subclass returns. SelectPropertyGridItem does nothing while PropGridItems is empty.
    ''' </summary>
    Public Sub SelectGridItem(ByVal sender As Object, ByVal e As MyEventArgs.SelectGridItemEventArgs)
        If Not LoadingProperties Then
            SelectPropertyGridItem(GetPropertyGrid, e.Name)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other handlers it ignores LoadingProperties and runs BadWordCheck every time.
    ''' </summary>
    Public Sub CheckBadWords(ByVal sender As Object, ByVal e As CheckBadWordsEventArgs)
        BadWordCheck()
    End Sub

#End Region

#Region "Document Overrides"

    ''' <summary>
    ''' Overridable hooks for derived activities. The functions have empty bodies and so return
    ''' Nothing, and the subs do nothing, which lets the code in this class run against a plain
    ''' CActivity without drawing or generating anything.
    ''' </summary>
    Public Overridable Function GetDisplay() As UserControl
    End Function

    Public Overridable Sub CloseDisplay()
    End Sub

    ''' <summary>
    ''' Returning Nothing, as it does here, makes PropertyGridSaveLayout return before touching
    ''' PropGridItems, so a save then writes whatever expansion states the list already held.
    ''' </summary>
    Public Overridable Function GetPropertyGrid() As PropertyGrid
    End Function

    Public Overridable Sub Initiate()
    End Sub

    Public Overridable Sub Initiate(ByVal strFilePath As String)
    End Sub

    Public Overridable Sub InitiateFromWizard(ByVal struct As MyStructures.WizardOptions)
    End Sub

    Public Overridable Sub SelectDataFile(ByVal name As String)
    End Sub

    Public Overridable Sub GenerateNew()
    End Sub

    Public Overridable Sub GenerateFromFile()
    End Sub

    ''' <summary>
    ''' Called by DocumentGenerate, and during regenerate printing on the workspace's active
    ''' activity before each round after the first.
    ''' </summary>
    Public Overridable Sub Generate()
    End Sub

    ''' <summary>
    ''' Called by DocumentRefresh for each part change made outside loading.
    ''' </summary>
    Public Overridable Sub Refresh()
    End Sub

    Public Overridable Sub BadWordCheck()
    End Sub

    Public Overridable Sub RefreshPropertyGrid()
    End Sub

    ''' <summary>
    ''' Called last inside the root element by SaveDataToXML, after the four header and footer
    ''' sections, so whatever a subclass writes follows them. blnSaveSettingsOnly is True when
    ''' saving per-activity defaults through SaveActivitySettings and False for worksheet files.
    ''' </summary>
    Public Overridable Sub SaveSpecificProperties(ByVal objXMLTextWriter As XmlTextWriter, _
                                                  ByVal blnSaveSettingsOnly As Boolean)
    End Sub

    Public Overridable Function IsAnswerKeyImage() As String
    End Function

    Public Overridable Sub DrawPage()
    End Sub

    ''' <summary>
    ''' Print calls this on the workspace's active activity once printing ends, after ShowAnswers
    ''' has been restored.
    ''' </summary>
    Public Overridable Sub ReDrawPage()
    End Sub

    Public Overridable Sub RefreshDataFiles()
    End Sub

    ''' <summary>
    ''' PageDraw calls this between the header and the footer with the same graphics, offsets, zoom
    ''' and string format, so the body paints over the header and under the footer.
    ''' </summary>
    Public Overridable Sub Draw(ByVal intPageNumber As Integer, ByVal objGraphics As Graphics, _
        ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, _
        ByVal objStringFormat As StringFormat)
    End Sub

#End Region

#Region "Worksheet Methods"

    ''' <summary>
    ''' Replaces the first-page quotation with a random row from the riddles file. A missing file,
    ''' or one DataSet.ReadXml cannot parse, leaves the quotation unchanged without any message.
    ''' </summary>
    Public Sub GetNewQuotation()

        Try

            Dim strFilePath As String = MStart.Workspace.AppSettings.RiddlesFile

            If Not File.Exists(strFilePath) Then
                Exit Sub
            End If

            Dim dsData As New DataSet

            Try
                dsData.ReadXml(strFilePath)
            Catch exp As Exception
                Exit Sub
            End Try

            Dim tblData As DataTable = dsData.Tables(0)
            ' Randomize with no argument reseeds Rnd from the system timer, so successive calls do
            ' not repeat the same sequence.
            Randomize()

            ' Rnd returns a value from 0 up to but not including 1, so the row is 0 to Count-1:
            ' with 5 rows and Rnd 0.73, 5 * 0.73 = 3.65 and Int gives row 3. With no rows, Rows(0)
            ' throws below and the outer Catch reports it.
            Dim intRow As Integer = CInt(Int(tblData.Rows.Count * Rnd()))

            ' Only the first column is read, and blank text is skipped so the existing quotation
            ' stays. The raised flag keeps any change event from the assignment from refreshing
            ' the document.
            LoadingProperties = True
            Dim strText As String = tblData.Rows(intRow).Item(0).ToString
            If strText.Trim <> String.Empty Then
                Headers.FirstPageHeader.Quotation.QuotationText = strText
            End If
            LoadingProperties = False

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one page, lays out its header, footer and work area with refresh suppressed, and
    ''' returns that page's work area for the caller to fill. If anything throws, the handler
    ''' reports it and the function returns Nothing.
    ''' </summary>
    Public Function AddNewPage() As CTable
        Try
            Dim intPageNumber As Integer = 0
            AddPage()
            ' AddPage appends at the end, so the new page is the last index; whenever other pages
            ' exist it is a later page and takes the subsequent-page header and footer.
            intPageNumber = Pages.Count - 1
            LoadingProperties = True
            UpdateHeaders(intPageNumber)
            UpdateFooters(intPageNumber)
            SetWorkArea(intPageNumber)
            LoadingProperties = False
            Return (Pages(intPageNumber).WorkArea)
        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try
    End Function

    ''' <summary>
    ''' Trims the collection to its first page and lays that page out again. Pages are removed from
    ''' the end down to index 1, so with 4 pages indices 3, 2 and 1 go and no remaining index shifts
    ''' during the loop. Index 0 must exist; with no pages the layout helpers throw inside their own
    ''' Catch blocks.
    ''' </summary>
    Public Sub SetupDocument()
        Dim intIndex As Integer = 0

        If Pages.Count > 1 Then
            intIndex = Pages.Count - 1
            While intIndex >= 1
                Pages.RemoveAt(intIndex)
                intIndex -= 1
            End While
        End If

        LoadingProperties = True

        ' Header and footer first, then the work area, which is sized from their heights.
        UpdateHeaders(0)
        UpdateFooters(0)
        SetWorkArea(0)

        LoadingProperties = False

    End Sub

    ''' <summary>
    ''' Page 0 gets the first-page header through UpdatePrimary; any other index gets the
    ''' subsequent-page header through UpdateAdditional. Both receive the page's left, top and
    ''' width, so the header starts at the top margin and spans the printable width.
    ''' </summary>
    Private Sub UpdateHeaders(ByVal intPageNumber As Integer)

        Try

            Dim objPage As CPage = Pages(intPageNumber)
            If intPageNumber = 0 Then
                objPage.Header.UpdatePrimary(objPage.Left, objPage.Top, objPage.Width, Headers.FirstPageHeader)
            Else
                objPage.Header.UpdateAdditional(objPage.Left, objPage.Top, objPage.Width, Headers.SubPageHeader)
            End If

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

    ''' <summary>
    ''' Passes the page's bottom edge as the vertical position: for Top 100 and Height 900 the
    ''' footer is given 1000. Page 0 takes the first-page footer and every other page the
    ''' subsequent-page footer.
    ''' </summary>
    Private Sub UpdateFooters(ByVal intPageNumber As Integer)

        Try

            Dim objPage As CPage = Pages(intPageNumber)
            If intPageNumber = 0 Then
                objPage.Footer.Update(objPage.Left, objPage.Top + objPage.Height, objPage.Width, Footers.FirstPageFooter)
            Else
                objPage.Footer.Update(objPage.Left, objPage.Top + objPage.Height, objPage.Width, Footers.SubPageFooter)
            End If

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

    ''' <summary>
    ''' Fits the work area between header and footer, so both must already be updated. The area
    ''' starts 20 below the header's bottom and is 30 shorter than the height the header and footer
    ''' leave. With page Height 900, header Top 100 and Height 150, and footer Height 50, Top is 100
    ''' + 150 + 20 = 270 and Height is 900 - 150 - 50 - 30 = 670.
    ''' </summary>
    Private Sub SetWorkArea(ByVal intPageNumber As Integer)
        Try
            Dim objPage As CPage = Pages(intPageNumber)

            With objPage.WorkArea
                .Top = objPage.Header.Top + objPage.Header.Height + 20
                .Height = objPage.Height - objPage.Header.Height - objPage.Footer.Height - 30
                .Width = objPage.Width
                .Left = objPage.Left
            End With

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try
    End Sub

#End Region

#Region "Worksheet Document Methods"

    ''' <summary>
    ''' Releases the objects this instance holds. Afterwards Headers, Footers and PropGridItems are
    ''' Nothing, so no method that uses them should be called on this instance again. Derived
    ''' classes can override it to release their own objects as well.
    ''' </summary>
    Public Overridable Sub CloseActivity()

        Try

            PropGridItems = Nothing

            PageGraphics.Dispose()
            PageGraphics = Nothing

            Headers = Nothing
            Footers = Nothing

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

    ''' <summary>
    ''' Writes this activity's current settings as its defaults to the application data folder,
    ''' under the activity name in lower case: ActivityName "Puzzle" gives puzzle.xml. The True
    ''' argument tells SaveSpecificProperties that this is a settings-only save.
    ''' </summary>
    Public Sub SaveActivitySettings()

        Try
            Dim strSettingsFilePath As String = _
                MStart.Workspace.ApplicationDataFolder & "\" & ActivityName.ToLower & ".xml"
            SaveDataToXML(strSettingsFilePath, True)
        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

    ''' <summary>
    ''' Saves to the current path, or asks for one through SaveAs when there is none or its file
    ''' no longer exists. Returns False when nothing was saved.
    ''' </summary>
    Public Function Save() As Boolean

        Try

            ' No path yet, so SaveAs asks for one; a cancelled dialog falls through, and the
            ' function returns its default False.
            If ActivityFilePath = String.Empty Then
                If SaveAs() Then
                    Me.ActivityIsDirty = False
                    Return True
                End If
            Else
                ' A path whose file has gone is handled like a new worksheet, and SaveAs's result
                ' is returned as it stands, SaveAs clearing the dirty flag itself.
                If File.Exists(ActivityFilePath) Then
                    If SaveDataToXML(ActivityFilePath, False) Then
                        ActivityIsDirty = False
                        Return True
                    End If
                Else
                    Return SaveAs()
                End If
            End If

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Function

    ''' <summary>
    ''' Asks for a .vws path, refuses a file name already used by another open activity, adopts the
    ''' path and title, and writes the file. It returns True only when the file was written;
    ''' cancelling, an empty name or a duplicate returns False.
    ''' </summary>
    Public Function SaveAs() As Boolean

        Try

            Dim strFilePath As String = String.Empty

            Dim objSaveFileDialog As New SaveFileDialog
            With objSaveFileDialog
                .DefaultExt = ".vws"
                .AddExtension = True
                .InitialDirectory = MStart.Workspace.AppSettings.WorksheetsFolder
                .Filter = "Vocabulary Worksheet (*.vws)|*.vws"

                Dim eResult As DialogResult = objSaveFileDialog.ShowDialog()
                If eResult = DialogResult.OK Then
                    strFilePath = .FileName
                    If strFilePath = String.Empty Then
                        Return False
                    End If
                    ' AddExtension adds the default extension when the name has none; this line
                    ' appends .vws to any name still not ending in it, so "unit1.txt" becomes
                    ' "unit1.txt.vws".
                    If Not strFilePath.EndsWith(".vws") Then strFilePath &= ".vws"
                Else
                    Return False
                End If

                ' Reached only after OK; PauseForEvents(100) is called once the dialog is gone and
                ' before any message box or file write.
                .Dispose()
                PauseForEvents(100)
            End With

            ' Tabs and worksheets are found by file name, so a name that another tab already
            ' has is refused, as Open refuses it.
            For Each objActivity As CActivity In MStart.Workspace.Activities
                If objActivity IsNot Me AndAlso objActivity.ActivityTitle = Path.GetFileName(strFilePath) Then
                    MessageBox.Show("A worksheet with that file name is already open.", MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            Next

            ' Path and title change before the write, so the activity keeps the new path and title
            ' even if SaveDataToXML then fails.
            ActivityFilePath = strFilePath
            ActivityTitle = Path.GetFileName(strFilePath)

            If SaveDataToXML(ActivityFilePath, False) Then
                ActivityIsDirty = False
                Return True
            End If

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Function

    ''' <summary>
    ''' Writes the whole worksheet file: an ApplicationInfo block, each DocumentProperties value,
    ''' the property-grid expansion states, the four header and footer sections, then the subclass's
    ''' own data, all under one root element. Returns True once everything is flushed; failures show
    ''' a message or go to the handler and return False. Finally closes the writer on every path
    ''' after it was created.
    ''' </summary>
    Public Function SaveDataToXML(ByVal strFilePath As String, ByVal blnSaveSettingsOnly As Boolean) As Boolean

        Dim objXMLTextWriter As XmlTextWriter

        Try

            Try
                ' Encoding.Unicode writes UTF-16 with a byte-order mark, and the writer creates or
                ' overwrites the file. A path that cannot be opened is reported to the user and
                ' nothing else is written.
                objXMLTextWriter = New XmlTextWriter(strFilePath, Encoding.Unicode)
            Catch exp As Exception
                MessageBox.Show("Worksheet data could not be saved. " & exp.Message, MStart.Workspace.ApplicationName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End Try

            With objXMLTextWriter
                .Formatting = Formatting.Indented
                .Indentation = 4

                .WriteStartDocument()
                .WriteComment("Company Website: http://www.worksheetmaker.example")
                .WriteComment("Company E-mail: support@worksheetmaker.example")
                .WriteComment("Modifying this generated file will probably render it invalid.")
                ' Elements written below without a namespace argument inherit this root's default
                ' namespace, which is why the readers select every section by the same namespace
                ' string.
                .WriteStartElement("Settings", "Schoolhouse Technologies")

                Dim strVersion As String = String.Empty
                With System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
                    ' Major.Minor.Build with no prefix, unlike SaveGlobalFormatting, which writes
                    ' "Version " first; LoadCommonActivitySettings tells the two kinds of file
                    ' apart by that prefix.
                    strVersion = .Major & "." & .Minor & "." & .Build
                End With

                Dim strDate As String = Now.ToLongDateString
                ' Today's short date in the current culture, passed through EncryptString and
                ' stored as DataKey; LoadCommonActivitySettings reads it back together with
                ' Version.
                Dim strDataKey As String = EncryptString(Now.ToShortDateString)

                .WriteStartElement("ApplicationInfo")
                .WriteElementString("Application", MStart.Workspace.ApplicationName.ToString)
                .WriteElementString("Version", strVersion)
                .WriteElementString("Activity", ActivityName.ToString)
                .WriteElementString("Date", strDate)
                .WriteElementString("DataKey", strDataKey)
                .WriteEndElement()

                ' Reflection over DocumentProperties' public properties. The reader finds each one
                ' by name, so the order GetProperties returns does not matter, but the attributes
                ' go out as Name, Type, Value in that order because ReadDocumentProperties reads
                ' them by position.
                Dim props As PropertyInfo() = DocumentProperties.GetType.GetProperties()
                .WriteStartElement("DocumentProperties")
                For Each prop As PropertyInfo In props
                    ' Font and Color properties are left out by their type name. A property whose
                    ' value is Nothing throws at ToString, which ends the save through the outer
                    ' Catch with a False result.
                    If Not (prop.PropertyType.Name.ToString = "Font") And Not (prop.PropertyType.Name.ToString = "Color") Then
                        .WriteStartElement("Property")
                        .WriteAttributeString("Name", prop.Name.ToString)
                        .WriteAttributeString("Type", prop.PropertyType.Name.ToString)
                        .WriteAttributeString("Value", prop.GetValue(DocumentProperties, Nothing).ToString)
                        .WriteEndElement()
                    End If
                Next
                .WriteEndElement()

                .WriteStartElement("PropertyGridItems")
                ' Refreshes PropGridItems from the live grid first, so the saved states match what
                ' the user sees. Each item stores its title and Expanded as "True" or "False",
                ' which Boolean.Parse reads back in ReadPropertyGridItems.
                PropertyGridSaveLayout(GetPropertyGrid)
                For Each propitem As CPropGridItem In PropGridItems
                    .WriteStartElement("Item")
                    .WriteAttributeString("Name", propitem.Title)
                    .WriteAttributeString("Type", "String")
                    .WriteAttributeString("Value", propitem.Expanded.ToString)
                    .WriteEndElement()
                Next
                .WriteEndElement()

                ' The four sections are filled by SavePropertiesEx, and both loaders expect their
                ' contents as nested Name, Type and Value elements inside them.
                .WriteStartElement("Header")
                Headers.FirstPageHeader.SavePropertiesEx(objXMLTextWriter)
                .WriteEndElement()

                .WriteStartElement("AdditionalHeader")
                Headers.SubPageHeader.SavePropertiesEx(objXMLTextWriter)
                .WriteEndElement()

                .WriteStartElement("Footer")
                Footers.FirstPageFooter.SavePropertiesEx(objXMLTextWriter)
                .WriteEndElement()

                .WriteStartElement("AdditionalFooter")
                Footers.SubPageFooter.SavePropertiesEx(objXMLTextWriter)
                .WriteEndElement()

                SaveSpecificProperties(objXMLTextWriter, blnSaveSettingsOnly)

                .WriteEndElement()
                .WriteEndDocument()
                .Flush()
            End With

            Return True

        Catch exp As Exception
            ' The disk-full case is recognised only by the exception's message text; any other
            ' failure goes to the general handler.
            If exp.Message.Trim = "There is not enough space on the disk." Then
                MessageBox.Show("There is not enough space on the disk to save the worksheet file.", _
                                MStart.Workspace.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                MExceptionHandler.HandleException(m_strModuleName, exp)
            End If
        Finally
            If Not objXMLTextWriter Is Nothing Then
                objXMLTextWriter.Close()
            End If
            ' GC.Collect forces a full collection after every save, successful or not.
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Reads a worksheet file into the header and footer settings, the document properties and the
    ''' saved grid layout. It first parses each section into a flat list of name, type and value
    ''' items, then applies the lists with LoadingProperties raised. Subclass data in the file is
    ''' left for the subclass to read.
    ''' </summary>
    Public Sub LoadCommonActivitySettings(ByVal strFilePath As String)

        Dim dataLoadDocument As New CDataCollection
        Dim dataLoadText As New CDataCollection
        Dim dataPrimaryFooter As New CDataCollection
        Dim dataSubsequentFooter As New CDataCollection

        Dim iteratorItems As XPathNodeIterator
        Dim dataItem As CDataItem

        Dim objFileStream As FileStream
        Dim objXmlDoc As XmlDocument = New XmlDocument
        Dim objNavigator As XPathNavigator
        Dim iteratorHeaderChildren, iteratorHeader1Children, _
            iteratorHeader2Children, iteratorHeader3Children As XPathNodeIterator

        Try

            Try
                ' FileShare.None with read-write access fails when another process has the file
                ' open or the file is read-only; the user then sees the message and nothing is
                ' loaded.
                objFileStream = File.Open(strFilePath, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Catch exp As Exception
                MessageBox.Show("Worksheet data could not be accessed. " & exp.Message, MStart.Workspace.ApplicationName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            Try
                objXmlDoc.Load(objFileStream)
            Catch exp As Exception
                MessageBox.Show("Worksheet data could not be accessed. " & exp.Message, MStart.Workspace.ApplicationName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                objFileStream.Close()
                Exit Sub
            End Try

            objNavigator = objXmlDoc.CreateNavigator()

            Dim strDataKey As String = String.Empty
            Dim strVersion As String = String.Empty

            ' Only Version and DataKey are taken from ApplicationInfo; other children are passed
            ' over.
            iteratorItems = objNavigator.SelectDescendants("ApplicationInfo", "Schoolhouse Technologies", True)
            iteratorItems.MoveNext()
            iteratorHeaderChildren = iteratorItems.Current.SelectChildren(XPathNodeType.Element)
            While iteratorHeaderChildren.MoveNext()
                Select Case iteratorHeaderChildren.Current.Name
                    Case "Version"
                        strVersion = iteratorHeaderChildren.Current.Value
                    Case "DataKey"
                        strDataKey = iteratorHeaderChildren.Current.Value
                End Select
            End While

            ' When the evaluation flag is set and the file has no Version text, a message is shown
            ' and End stops the whole application. A Version starting with "Version" marks a
            ' global formatting file and skips the IsExpiredDate call.
            If [Global].Eval Then
                If strVersion.Trim = String.Empty Then
                    MessageBox.Show("Your evaluation period has expired.", "Vocabulary Worksheet Factory", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End
                ElseIf Not strVersion.StartsWith("Version") Then
                    If IsExpiredDate(strDataKey) Then
                    End If
                End If
            End If

            ' DocumentProperties and PropertyGridItems are optional and read only when the section
            ' exists; the four header and footer sections below are taken as present.
            iteratorItems = objNavigator.SelectDescendants("DocumentProperties", "Schoolhouse Technologies", True)
            If iteratorItems.Count > 0 Then
                ReadDocumentProperties(iteratorItems)
            End If

            iteratorItems = objNavigator.SelectDescendants("PropertyGridItems", "Schoolhouse Technologies", True)
            If iteratorItems.Count > 0 Then
                ReadPropertyGridItems(iteratorItems)
            End If

            ' Flattens the Header section into dataLoadDocument. A Name, Type and Value triple is
            ' recognised up to four levels below Header: directly under a child of Header, where
            ' one item is created per child, or deeper, where each Name starts a new item. An item
            ' is added when its Value is read, so within a triple Name must come before Value, and
            ' the same Name at any depth maps to the same property.
            iteratorItems = objNavigator.SelectDescendants("Header", "Schoolhouse Technologies", True)
            iteratorItems.MoveNext()
            iteratorHeaderChildren = iteratorItems.Current.SelectChildren(XPathNodeType.Element)
            While iteratorHeaderChildren.MoveNext()
                dataItem = New CDataItem
                iteratorHeader1Children = iteratorHeaderChildren.Current.SelectChildren(XPathNodeType.Element)

                While iteratorHeader1Children.MoveNext()
                    Select Case iteratorHeader1Children.Current.Name
                        Case "Name"
                            dataItem.ItemA = iteratorHeader1Children.Current.Value
                        Case "Type"
                            dataItem.ItemB = iteratorHeader1Children.Current.Value
                        Case "Value"
                            dataItem.ItemC = iteratorHeader1Children.Current.Value
                            dataLoadDocument.Add(dataItem)
                    End Select
                    iteratorHeader2Children = iteratorHeader1Children.Current.SelectChildren(XPathNodeType.Element)
                    While iteratorHeader2Children.MoveNext()
                        Select Case iteratorHeader2Children.Current.Name
                            Case "Name"
                                dataItem = New CDataItem
                                dataItem.ItemA = iteratorHeader2Children.Current.Value
                            Case "Type"
                                dataItem.ItemB = iteratorHeader2Children.Current.Value
                            Case "Value"
                                dataItem.ItemC = iteratorHeader2Children.Current.Value
                                dataLoadDocument.Add(dataItem)
                        End Select
                        iteratorHeader3Children = iteratorHeader2Children.Current.SelectChildren(XPathNodeType.Element)
                        While iteratorHeader3Children.MoveNext()
                            Select Case iteratorHeader3Children.Current.Name
                                Case "Name"
                                    dataItem = New CDataItem
                                    dataItem.ItemA = iteratorHeader3Children.Current.Value
                                Case "Type"
                                    dataItem.ItemB = iteratorHeader3Children.Current.Value
                                Case "Value"
                                    dataItem.ItemC = iteratorHeader3Children.Current.Value
                                    dataLoadDocument.Add(dataItem)
                            End Select
                        End While
                    End While
                End While
            End While

            ' AdditionalHeader, Footer and AdditionalFooter are read the same way but only to
            ' three levels below the section, one fewer than Header, into dataLoadText,
            ' dataPrimaryFooter and dataSubsequentFooter.
            iteratorItems = objNavigator.SelectDescendants("AdditionalHeader", "Schoolhouse Technologies", True)
            iteratorItems.MoveNext()
            iteratorHeaderChildren = iteratorItems.Current.SelectChildren(XPathNodeType.Element)
            While iteratorHeaderChildren.MoveNext()
                dataItem = New CDataItem
                iteratorHeader1Children = iteratorHeaderChildren.Current.SelectChildren(XPathNodeType.Element)
                While iteratorHeader1Children.MoveNext()
                    Select Case iteratorHeader1Children.Current.Name
                        Case "Name"
                            dataItem.ItemA = iteratorHeader1Children.Current.Value
                        Case "Type"
                            dataItem.ItemB = iteratorHeader1Children.Current.Value
                        Case "Value"
                            dataItem.ItemC = iteratorHeader1Children.Current.Value
                            dataLoadText.Add(dataItem)
                    End Select
                    iteratorHeader2Children = iteratorHeader1Children.Current.SelectChildren(XPathNodeType.Element)
                    While iteratorHeader2Children.MoveNext()
                        Select Case iteratorHeader2Children.Current.Name
                            Case "Name"
                                dataItem = New CDataItem
                                dataItem.ItemA = iteratorHeader2Children.Current.Value
                            Case "Type"
                                dataItem.ItemB = iteratorHeader2Children.Current.Value
                            Case "Value"
                                dataItem.ItemC = iteratorHeader2Children.Current.Value
                                dataLoadText.Add(dataItem)
                        End Select
                    End While
                End While
            End While

            iteratorItems = objNavigator.SelectDescendants("Footer", "Schoolhouse Technologies", True)
            iteratorItems.MoveNext()
            iteratorHeaderChildren = iteratorItems.Current.SelectChildren(XPathNodeType.Element)
            While iteratorHeaderChildren.MoveNext()
                dataItem = New CDataItem
                iteratorHeader1Children = iteratorHeaderChildren.Current.SelectChildren(XPathNodeType.Element)
                While iteratorHeader1Children.MoveNext()
                    Select Case iteratorHeader1Children.Current.Name
                        Case "Name"
                            dataItem.ItemA = iteratorHeader1Children.Current.Value
                        Case "Type"
                            dataItem.ItemB = iteratorHeader1Children.Current.Value
                        Case "Value"
                            dataItem.ItemC = iteratorHeader1Children.Current.Value
                            dataPrimaryFooter.Add(dataItem)
                    End Select
                    iteratorHeader2Children = iteratorHeader1Children.Current.SelectChildren(XPathNodeType.Element)
                    While iteratorHeader2Children.MoveNext()
                        Select Case iteratorHeader2Children.Current.Name
                            Case "Name"
                                dataItem = New CDataItem
                                dataItem.ItemA = iteratorHeader2Children.Current.Value
                            Case "Type"
                                dataItem.ItemB = iteratorHeader2Children.Current.Value
                            Case "Value"
                                dataItem.ItemC = iteratorHeader2Children.Current.Value
                                dataPrimaryFooter.Add(dataItem)
                        End Select
                    End While
                End While
            End While

            iteratorItems = objNavigator.SelectDescendants("AdditionalFooter", "Schoolhouse Technologies", True)
            iteratorItems.MoveNext()
            iteratorHeaderChildren = iteratorItems.Current.SelectChildren(XPathNodeType.Element)
            While iteratorHeaderChildren.MoveNext()
                dataItem = New CDataItem
                iteratorHeader1Children = iteratorHeaderChildren.Current.SelectChildren(XPathNodeType.Element)
                While iteratorHeader1Children.MoveNext()
                    Select Case iteratorHeader1Children.Current.Name
                        Case "Name"
                            dataItem.ItemA = iteratorHeader1Children.Current.Value
                        Case "Type"
                            dataItem.ItemB = iteratorHeader1Children.Current.Value
                        Case "Value"
                            dataItem.ItemC = iteratorHeader1Children.Current.Value
                            dataSubsequentFooter.Add(dataItem)
                    End Select
                    iteratorHeader2Children = iteratorHeader1Children.Current.SelectChildren(XPathNodeType.Element)
                    While iteratorHeader2Children.MoveNext()
                        Select Case iteratorHeader2Children.Current.Name
                            Case "Name"
                                dataItem = New CDataItem
                                dataItem.ItemA = iteratorHeader2Children.Current.Value
                            Case "Type"
                                dataItem.ItemB = iteratorHeader2Children.Current.Value
                            Case "Value"
                                dataItem.ItemC = iteratorHeader2Children.Current.Value
                                dataSubsequentFooter.Add(dataItem)
                        End Select
                    End While
                End While
            End While

            ' Values are applied in file order with refresh suppressed, so when a name repeats the
            ' last value wins. Names not listed fall to Case Else and are ignored, so a file
            ' containing unknown names still loads.
            LoadingProperties = True

            ' Some settings accept two names, such as FieldFont for FieldsFont and LinesVisible
            ' for LineVisible, so files using either spelling set the same property. Fonts and
            ' colours pass through GetShortFontString and GetShortColorString; other values are
            ' assigned as read from the file, leaving any conversion to the property's type to
            ' Visual Basic at run time.
            For Each dataItem In dataLoadDocument
                Select Case dataItem.ItemA
                    Case Is = "HeaderVisible"
                        Headers.FirstPageHeader.HeaderVisible = dataItem.ItemC
                    Case Is = "AnswerKeyImage"
                        Headers.FirstPageHeader.AnswerKeyImage = dataItem.ItemC
                    Case Is = "TitleText"
                        Headers.FirstPageHeader.Title.TitleText = dataItem.ItemC
                    Case Is = "TitleFont"
                        Headers.FirstPageHeader.Title.TitleFont = GetShortFontString(dataItem.ItemC)
                    Case Is = "TitleColor"
                        Headers.FirstPageHeader.Title.TitleColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "QuotationText"
                        Headers.FirstPageHeader.Quotation.QuotationText = dataItem.ItemC
                    Case Is = "QuotationFont"
                        Headers.FirstPageHeader.Quotation.QuotationFont = GetShortFontString(dataItem.ItemC)
                    Case Is = "QuotationColor"
                        Headers.FirstPageHeader.Quotation.QuotationColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "QuotationVisible"
                        Headers.FirstPageHeader.Quotation.QuotationVisible = dataItem.ItemC
                    Case Is = "Field1"
                        Headers.FirstPageHeader.Fields.Field1 = dataItem.ItemC
                    Case Is = "Field2"
                        Headers.FirstPageHeader.Fields.Field2 = dataItem.ItemC
                    Case Is = "Field3"
                        Headers.FirstPageHeader.Fields.Field3 = dataItem.ItemC
                    Case Is = "Field4"
                        Headers.FirstPageHeader.Fields.Field4 = dataItem.ItemC
                    Case Is = "FieldFont", "FieldsFont"
                        Headers.FirstPageHeader.Fields.FieldsFont = GetShortFontString(dataItem.ItemC)
                    Case Is = "FieldColor", "FieldsColor"
                        Headers.FirstPageHeader.Fields.FieldsColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "InstructionsVisible"
                        Headers.FirstPageHeader.Instructions.InstructionsVisible = dataItem.ItemC
                    Case Is = "InstructionsText"
                        Headers.FirstPageHeader.Instructions.InstructionsText = dataItem.ItemC
                    Case Is = "InstructionsFont"
                        Headers.FirstPageHeader.Instructions.InstructionsFont = GetShortFontString(dataItem.ItemC)
                    Case Is = "InstructionsColor"
                        Headers.FirstPageHeader.Instructions.InstructionsColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "AutoDateField"
                        Headers.FirstPageHeader.Fields.AutoDateField = dataItem.ItemC
                    Case Is = "PictureVisible"
                        Headers.FirstPageHeader.HeaderPicture.PictureVisible = dataItem.ItemC
                    Case Is = "PictureAlign"
                        Headers.FirstPageHeader.HeaderPicture.PictureAlign = dataItem.ItemC
                    Case Is = "LinesVisible", "LineVisible"
                        Headers.FirstPageHeader.Lines.LineVisible = dataItem.ItemC
                    Case Is = "LineColor"
                        Headers.FirstPageHeader.Lines.LineColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "LineWidth"
                        Headers.FirstPageHeader.Lines.LineWidth = dataItem.ItemC
                    Case Is = "ImagePath"
                        Headers.FirstPageHeader.HeaderPicture.ImagePath = dataItem.ItemC
                    Case Is = "Picture"
                        ' A blank Picture value keeps the current picture rather than passing
                        ' empty text to ImageFromXML.
                        If dataItem.ItemC.Trim <> String.Empty Then
                            Headers.FirstPageHeader.HeaderPicture.Picture = ImageFromXML(dataItem.ItemC)
                        End If
                    Case Else
                End Select
            Next

            ' Subsequent-page header: Font and TextColor are accepted as names for the fields'
            ' font and colour, and PageNumbering has no first-page counterpart.
            For Each dataItem In dataLoadText
                Select Case dataItem.ItemA
                    Case Is = "HeaderVisible"
                        Headers.SubPageHeader.HeaderVisible = dataItem.ItemC
                    Case Is = "Field1"
                        Headers.SubPageHeader.Fields.Field1 = dataItem.ItemC
                    Case Is = "Field2"
                        Headers.SubPageHeader.Fields.Field2 = dataItem.ItemC
                    Case Is = "Field3"
                        Headers.SubPageHeader.Fields.Field3 = dataItem.ItemC
                    Case Is = "PageNumbering"
                        Headers.SubPageHeader.Fields.PageNumbering = dataItem.ItemC
                    Case Is = "Font", "FieldsFont"
                        Headers.SubPageHeader.Fields.FieldsFont = GetShortFontString(dataItem.ItemC)
                    Case Is = "TextColor", "FieldsColor"
                        Headers.SubPageHeader.Fields.FieldsColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "LineVisible"
                        Headers.SubPageHeader.Line.LineVisible = dataItem.ItemC
                    Case Is = "LineColor"
                        Headers.SubPageHeader.Line.LineColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "LineWidth"
                        Headers.SubPageHeader.Line.LineWidth = dataItem.ItemC
                    Case Else
                End Select
            Next

            ' First-page footer, accepting the same alternate names as the subsequent-page header.
            For Each dataItem In dataPrimaryFooter
                Select Case dataItem.ItemA
                    Case Is = "FooterVisible"
                        Footers.FirstPageFooter.FooterVisible = dataItem.ItemC
                    Case Is = "Field1"
                        Footers.FirstPageFooter.Fields.Field1 = dataItem.ItemC
                    Case Is = "Field2"
                        Footers.FirstPageFooter.Fields.Field2 = dataItem.ItemC
                    Case Is = "Field3"
                        Footers.FirstPageFooter.Fields.Field3 = dataItem.ItemC
                    Case Is = "Font", "FieldsFont"
                        Footers.FirstPageFooter.Fields.FieldsFont = GetShortFontString(dataItem.ItemC)
                    Case Is = "TextColor", "FieldsColor"
                        Footers.FirstPageFooter.Fields.FieldsColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "LineVisible"
                        Footers.FirstPageFooter.Line.LineVisible = dataItem.ItemC
                    Case Is = "LineColor"
                        Footers.FirstPageFooter.Line.LineColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "LineWidth"
                        Footers.FirstPageFooter.Line.LineWidth = dataItem.ItemC
                    Case Else
                End Select
            Next

            ' Subsequent-page footer, reading the same names as the first-page footer.
            For Each dataItem In dataSubsequentFooter
                Select Case dataItem.ItemA
                    Case Is = "FooterVisible"
                        Footers.SubPageFooter.FooterVisible = dataItem.ItemC
                    Case Is = "Field1"
                        Footers.SubPageFooter.Fields.Field1 = dataItem.ItemC
                    Case Is = "Field2"
                        Footers.SubPageFooter.Fields.Field2 = dataItem.ItemC
                    Case Is = "Field3"
                        Footers.SubPageFooter.Fields.Field3 = dataItem.ItemC
                    Case Is = "Font", "FieldsFont"
                        Footers.SubPageFooter.Fields.FieldsFont = GetShortFontString(dataItem.ItemC)
                    Case Is = "TextColor", "FieldsColor"
                        Footers.SubPageFooter.Fields.FieldsColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "LineVisible"
                        Footers.SubPageFooter.Line.LineVisible = dataItem.ItemC
                    Case Is = "LineColor"
                        Footers.SubPageFooter.Line.LineColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "LineWidth"
                        Footers.SubPageFooter.Line.LineWidth = dataItem.ItemC
                    Case Else
                End Select
            Next

            LoadingProperties = False

        Catch exp As Exception
            ' Lowered here as well, so an exception while parsing or applying does not leave
            ' DocumentRefresh and the other handlers switched off.
            LoadingProperties = False
            MExceptionHandler.HandleException(m_strModuleName, exp)
        Finally

            ' Finally closes the stream on every path, including the early exit after a parse
            ' failure that already closed it; closing a closed FileStream again has no effect.
            If Not objFileStream Is Nothing Then
                objFileStream.Close()
            End If
            objFileStream = Nothing
            objXmlDoc = Nothing
            objNavigator = Nothing

            iteratorItems = Nothing
            iteratorHeaderChildren = Nothing
            iteratorHeader1Children = Nothing
            iteratorHeader2Children = Nothing
            iteratorHeader3Children = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Sets each saved document property back on DocumentProperties. It takes the unpositioned
    ''' iterator over DocumentProperties elements, moves to the first one, and reads each child's
    ''' attributes by position as name, type and value, matching the order SaveDataToXML writes
    ''' them.
    ''' </summary>
    Public Sub ReadDocumentProperties(ByVal iteratorProperties As XPathNodeIterator)

        Try

            Dim properties() As PropertyInfo
            Dim objIterator As XPathNodeIterator

            Dim objProperty As PropertyInfo
            Dim strPropertyName As String = String.Empty
            Dim strType As String = String.Empty
            Dim strValue As String = String.Empty

            iteratorProperties.MoveNext()
            objIterator = iteratorProperties.Current.SelectChildren(XPathNodeType.Element)

            While objIterator.MoveNext()
                ' The attributes are read by position, not by name, so Property elements with
                ' their attributes in another order or with extra ones would set the wrong values.
                ' MoveToParent returns the navigator to the element so the iterator can advance to
                ' the next sibling.
                objIterator.Current.MoveToFirstAttribute()
                strPropertyName = objIterator.Current.Value
                objIterator.Current.MoveToNextAttribute()
                strType = objIterator.Current.Value
                objIterator.Current.MoveToNextAttribute()
                strValue = objIterator.Current.Value
                objIterator.Current.MoveToParent()

                ' A name the class does not have gives Nothing and is skipped.
                objProperty = DocumentProperties.GetType().GetProperty(strPropertyName)

                If Not objProperty Is Nothing Then
                    ' Int32 and Boolean are parsed; any other type is set as the raw string, which
                    ' SetValue accepts only for a String property. A value that cannot be parsed
                    ' or set throws, and the Catch ends the loop with the later properties unread.
                    Select Case strType
                        Case Is = "Int32"
                            objProperty.SetValue(DocumentProperties, Int32.Parse(strValue), Nothing)
                        Case Is = "Boolean"
                            objProperty.SetValue(DocumentProperties, Boolean.Parse(strValue), Nothing)
                        Case Else
                            objProperty.SetValue(DocumentProperties, strValue, Nothing)
                    End Select
                End If
            End While

            objIterator = Nothing
            properties = Nothing
            objProperty = Nothing

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one CPropGridItem per saved Item element, taking its first attribute as the title
    ''' and its third, through Boolean.Parse, as the expanded state; the second attribute is stepped
    ''' past. It adds to PropGridItems without clearing it first.
    ''' </summary>
    Public Sub ReadPropertyGridItems(ByVal iteratorProperties As XPathNodeIterator)

        Try

            Dim objIterator As XPathNodeIterator

            Dim objPropGridItem As CPropGridItem
            Dim strTitle As String = String.Empty
            Dim strType As String = String.Empty
            Dim strValue As String = String.Empty

            iteratorProperties.MoveNext()
            objIterator = iteratorProperties.Current.SelectChildren(XPathNodeType.Element)

            While objIterator.MoveNext()
                objPropGridItem = New CPropGridItem
                objIterator.Current.MoveToFirstAttribute()
                objPropGridItem.Title = objIterator.Current.Value
                objIterator.Current.MoveToNextAttribute()
                strType = objIterator.Current.Value
                objIterator.Current.MoveToNextAttribute()
                ' Boolean.Parse accepts "True" or "False" in any letter case; anything else
                ' throws, and the Catch stops the rest of the items from loading.
                objPropGridItem.Expanded = Boolean.Parse(objIterator.Current.Value)
                PropGridItems.Add(objPropGridItem)
                objIterator.Current.MoveToParent()
            End While

            objIterator = Nothing

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

#End Region

#Region "Application Settings Methods"

    ''' <summary>
    ''' Writes the four header and footer sections to globalformatting.xml in the application data
    ''' folder, the file ApplyGlobalFormatting reads. Unlike SaveDataToXML it writes no date, data
    ''' key, document properties, grid layout or subclass data.
    ''' </summary>
    Public Sub SaveGlobalFormatting()

        Try

            Dim strFilePath As String = MStart.Workspace.ApplicationDataFolder & "\globalformatting.xml"
            Dim objXMLTextWriter As New XmlTextWriter(strFilePath, Encoding.Unicode)

            With objXMLTextWriter
                .Formatting = Formatting.Indented
                .Indentation = 4

                .WriteStartDocument()
                .WriteComment("Worksheet Maker: www.worksheetmaker.example")
                .WriteComment("Modifying this generated file will probably render it invalid.")
                .WriteStartElement("Settings", "Schoolhouse Technologies")

                Dim strVersion As String = String.Empty
                With System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
                    ' The "Version " prefix is what LoadCommonActivitySettings uses to tell this
                    ' kind of file from a worksheet file.
                    strVersion = "Version " & .Major & "." & .Minor & "." & .Build
                End With

                .WriteStartElement("ApplicationInfo")
                .WriteElementString("Application", MStart.Workspace.ApplicationName.ToString)
                .WriteElementString("Version", strVersion)
                .WriteElementString("Activity", ActivityName.ToString)
                .WriteEndElement()

                .WriteStartElement("Header")
                Headers.FirstPageHeader.SavePropertiesEx(objXMLTextWriter)
                .WriteEndElement()

                .WriteStartElement("AdditionalHeader")
                Headers.SubPageHeader.SavePropertiesEx(objXMLTextWriter)
                .WriteEndElement()

                .WriteStartElement("Footer")
                Footers.FirstPageFooter.SavePropertiesEx(objXMLTextWriter)
                .WriteEndElement()

                .WriteStartElement("AdditionalFooter")
                Footers.SubPageFooter.SavePropertiesEx(objXMLTextWriter)
                .WriteEndElement()

                .WriteEndElement()
                .WriteEndDocument()
                .Flush()
                ' The writer is closed here, after the last write and the flush.
                .Close()
            End With

            objXMLTextWriter = Nothing

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the shared header and footer formatting saved by SaveGlobalFormatting. A missing
    ''' file is ignored silently. It reads the four sections the same way LoadCommonActivitySettings
    ''' does, through a read-only XPathDocument, and takes no ApplicationInfo, document properties
    ''' or grid layout.
    ''' </summary>
    Public Sub ApplyGlobalFormatting()

        Try

            Dim strFilePath As String = MStart.Workspace.ApplicationDataFolder & "\globalformatting.xml"

            If Not File.Exists(strFilePath) Then
                Exit Sub
            End If

            Dim dataLoadDocument As New CDataCollection
            Dim dataLoadText As New CDataCollection
            Dim dataPrimaryFooter As New CDataCollection
            Dim dataSubsequentFooter As New CDataCollection

            Dim objXPathDocument As XPathDocument
            Dim objNavigator As XPathNavigator
            Dim iteratorHeaderParent, iteratorHeaderChildren, _
                iteratorHeader1Children, iteratorHeader2Children, iteratorHeader3Children As XPathNodeIterator

            Dim dataItem As CDataItem

            Try
                ' Any open or parse failure ends the method silently, leaving the formatting as it
                ' was.
                objXPathDocument = New XPathDocument(strFilePath)
            Catch exp As Exception
                Exit Sub
            End Try

            objNavigator = objXPathDocument.CreateNavigator()

            ' Same flattening as LoadCommonActivitySettings: Header is read to four levels below
            ' the section, the others to three, each into its own list.
            iteratorHeaderParent = objNavigator.SelectDescendants("Header", "Schoolhouse Technologies", True)
            iteratorHeaderParent.MoveNext()
            iteratorHeaderChildren = iteratorHeaderParent.Current.SelectChildren(XPathNodeType.Element)
            While iteratorHeaderChildren.MoveNext()
                dataItem = New CDataItem
                iteratorHeader1Children = iteratorHeaderChildren.Current.SelectChildren(XPathNodeType.Element)

                While iteratorHeader1Children.MoveNext()
                    Select Case iteratorHeader1Children.Current.Name
                        Case "Name"
                            dataItem.ItemA = iteratorHeader1Children.Current.Value
                        Case "Type"
                            dataItem.ItemB = iteratorHeader1Children.Current.Value
                        Case "Value"
                            dataItem.ItemC = iteratorHeader1Children.Current.Value
                            dataLoadDocument.Add(dataItem)
                    End Select
                    iteratorHeader2Children = iteratorHeader1Children.Current.SelectChildren(XPathNodeType.Element)
                    While iteratorHeader2Children.MoveNext()
                        Select Case iteratorHeader2Children.Current.Name
                            Case "Name"
                                dataItem = New CDataItem
                                dataItem.ItemA = iteratorHeader2Children.Current.Value
                            Case "Type"
                                dataItem.ItemB = iteratorHeader2Children.Current.Value
                            Case "Value"
                                dataItem.ItemC = iteratorHeader2Children.Current.Value
                                dataLoadDocument.Add(dataItem)
                        End Select
                        iteratorHeader3Children = iteratorHeader2Children.Current.SelectChildren(XPathNodeType.Element)
                        While iteratorHeader3Children.MoveNext()
                            Select Case iteratorHeader3Children.Current.Name
                                Case "Name"
                                    dataItem = New CDataItem
                                    dataItem.ItemA = iteratorHeader3Children.Current.Value
                                Case "Type"
                                    dataItem.ItemB = iteratorHeader3Children.Current.Value
                                Case "Value"
                                    dataItem.ItemC = iteratorHeader3Children.Current.Value
                                    dataLoadDocument.Add(dataItem)
                            End Select
                        End While
                    End While
                End While
            End While

            iteratorHeaderParent = objNavigator.SelectDescendants("AdditionalHeader", "Schoolhouse Technologies", True)
            iteratorHeaderParent.MoveNext()
            iteratorHeaderChildren = iteratorHeaderParent.Current.SelectChildren(XPathNodeType.Element)
            While iteratorHeaderChildren.MoveNext()
                dataItem = New CDataItem
                iteratorHeader1Children = iteratorHeaderChildren.Current.SelectChildren(XPathNodeType.Element)
                While iteratorHeader1Children.MoveNext()
                    Select Case iteratorHeader1Children.Current.Name
                        Case "Name"
                            dataItem.ItemA = iteratorHeader1Children.Current.Value
                        Case "Type"
                            dataItem.ItemB = iteratorHeader1Children.Current.Value
                        Case "Value"
                            dataItem.ItemC = iteratorHeader1Children.Current.Value
                            dataLoadText.Add(dataItem)
                    End Select
                    iteratorHeader2Children = iteratorHeader1Children.Current.SelectChildren(XPathNodeType.Element)
                    While iteratorHeader2Children.MoveNext()
                        Select Case iteratorHeader2Children.Current.Name
                            Case "Name"
                                dataItem = New CDataItem
                                dataItem.ItemA = iteratorHeader2Children.Current.Value
                            Case "Type"
                                dataItem.ItemB = iteratorHeader2Children.Current.Value
                            Case "Value"
                                dataItem.ItemC = iteratorHeader2Children.Current.Value
                                dataLoadText.Add(dataItem)
                        End Select
                    End While
                End While
            End While

            iteratorHeaderParent = objNavigator.SelectDescendants("Footer", "Schoolhouse Technologies", True)
            iteratorHeaderParent.MoveNext()
            iteratorHeaderChildren = iteratorHeaderParent.Current.SelectChildren(XPathNodeType.Element)
            While iteratorHeaderChildren.MoveNext()
                dataItem = New CDataItem
                iteratorHeader1Children = iteratorHeaderChildren.Current.SelectChildren(XPathNodeType.Element)
                While iteratorHeader1Children.MoveNext()
                    Select Case iteratorHeader1Children.Current.Name
                        Case "Name"
                            dataItem.ItemA = iteratorHeader1Children.Current.Value
                        Case "Type"
                            dataItem.ItemB = iteratorHeader1Children.Current.Value
                        Case "Value"
                            dataItem.ItemC = iteratorHeader1Children.Current.Value
                            dataPrimaryFooter.Add(dataItem)
                    End Select
                    iteratorHeader2Children = iteratorHeader1Children.Current.SelectChildren(XPathNodeType.Element)
                    While iteratorHeader2Children.MoveNext()
                        Select Case iteratorHeader2Children.Current.Name
                            Case "Name"
                                dataItem = New CDataItem
                                dataItem.ItemA = iteratorHeader2Children.Current.Value
                            Case "Type"
                                dataItem.ItemB = iteratorHeader2Children.Current.Value
                            Case "Value"
                                dataItem.ItemC = iteratorHeader2Children.Current.Value
                                dataPrimaryFooter.Add(dataItem)
                        End Select
                    End While
                End While
            End While

            iteratorHeaderParent = objNavigator.SelectDescendants("AdditionalFooter", "Schoolhouse Technologies", True)
            iteratorHeaderParent.MoveNext()
            iteratorHeaderChildren = iteratorHeaderParent.Current.SelectChildren(XPathNodeType.Element)
            While iteratorHeaderChildren.MoveNext()
                dataItem = New CDataItem
                iteratorHeader1Children = iteratorHeaderChildren.Current.SelectChildren(XPathNodeType.Element)
                While iteratorHeader1Children.MoveNext()
                    Select Case iteratorHeader1Children.Current.Name
                        Case "Name"
                            dataItem.ItemA = iteratorHeader1Children.Current.Value
                        Case "Type"
                            dataItem.ItemB = iteratorHeader1Children.Current.Value
                        Case "Value"
                            dataItem.ItemC = iteratorHeader1Children.Current.Value
                            dataSubsequentFooter.Add(dataItem)
                    End Select
                    iteratorHeader2Children = iteratorHeader1Children.Current.SelectChildren(XPathNodeType.Element)
                    While iteratorHeader2Children.MoveNext()
                        Select Case iteratorHeader2Children.Current.Name
                            Case "Name"
                                dataItem = New CDataItem
                                dataItem.ItemA = iteratorHeader2Children.Current.Value
                            Case "Type"
                                dataItem.ItemB = iteratorHeader2Children.Current.Value
                            Case "Value"
                                dataItem.ItemC = iteratorHeader2Children.Current.Value
                                dataSubsequentFooter.Add(dataItem)
                        End Select
                    End While
                End While
            End While

            ' Refresh stays suppressed while the four lists are applied.
            LoadingProperties = True

            ' This first-page list leaves out TitleText, QuotationText, InstructionsText and
            ' InstructionsVisible, so shared formatting does not replace this worksheet's own
            ' title, quotation or instructions. The other three lists match those of
            ' LoadCommonActivitySettings.
            For Each dataItem In dataLoadDocument
                Select Case dataItem.ItemA
                    Case Is = "HeaderVisible"
                        Headers.FirstPageHeader.HeaderVisible = dataItem.ItemC
                    Case Is = "AnswerKeyImage"
                        Headers.FirstPageHeader.AnswerKeyImage = dataItem.ItemC
                    Case Is = "TitleFont"
                        Headers.FirstPageHeader.Title.TitleFont = GetShortFontString(dataItem.ItemC)
                    Case Is = "TitleColor"
                        Headers.FirstPageHeader.Title.TitleColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "QuotationFont"
                        Headers.FirstPageHeader.Quotation.QuotationFont = GetShortFontString(dataItem.ItemC)
                    Case Is = "QuotationColor"
                        Headers.FirstPageHeader.Quotation.QuotationColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "QuotationVisible"
                        Headers.FirstPageHeader.Quotation.QuotationVisible = dataItem.ItemC
                    Case Is = "Field1"
                        Headers.FirstPageHeader.Fields.Field1 = dataItem.ItemC
                    Case Is = "Field2"
                        Headers.FirstPageHeader.Fields.Field2 = dataItem.ItemC
                    Case Is = "Field3"
                        Headers.FirstPageHeader.Fields.Field3 = dataItem.ItemC
                    Case Is = "Field4"
                        Headers.FirstPageHeader.Fields.Field4 = dataItem.ItemC
                    Case Is = "FieldFont", "FieldsFont"
                        Headers.FirstPageHeader.Fields.FieldsFont = GetShortFontString(dataItem.ItemC)
                    Case Is = "FieldColor", "FieldsColor"
                        Headers.FirstPageHeader.Fields.FieldsColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "InstructionsFont"
                        Headers.FirstPageHeader.Instructions.InstructionsFont = GetShortFontString(dataItem.ItemC)
                    Case Is = "InstructionsColor"
                        Headers.FirstPageHeader.Instructions.InstructionsColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "AutoDateField"
                        Headers.FirstPageHeader.Fields.AutoDateField = dataItem.ItemC
                    Case Is = "PictureVisible"
                        Headers.FirstPageHeader.HeaderPicture.PictureVisible = dataItem.ItemC
                    Case Is = "PictureAlign"
                        Headers.FirstPageHeader.HeaderPicture.PictureAlign = dataItem.ItemC
                    Case Is = "LinesVisible", "LineVisible"
                        Headers.FirstPageHeader.Lines.LineVisible = dataItem.ItemC
                    Case Is = "LineColor"
                        Headers.FirstPageHeader.Lines.LineColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "LineWidth"
                        Headers.FirstPageHeader.Lines.LineWidth = dataItem.ItemC
                    Case Is = "ImagePath"
                        Headers.FirstPageHeader.HeaderPicture.ImagePath = dataItem.ItemC
                    Case Is = "Picture"
                        If dataItem.ItemC.Trim <> String.Empty Then
                            Headers.FirstPageHeader.HeaderPicture.Picture = ImageFromXML(dataItem.ItemC)
                        End If
                    Case Else
                End Select
            Next

            For Each dataItem In dataLoadText
                Select Case dataItem.ItemA
                    Case Is = "HeaderVisible"
                        Headers.SubPageHeader.HeaderVisible = dataItem.ItemC
                    Case Is = "Field1"
                        Headers.SubPageHeader.Fields.Field1 = dataItem.ItemC
                    Case Is = "Field2"
                        Headers.SubPageHeader.Fields.Field2 = dataItem.ItemC
                    Case Is = "Field3"
                        Headers.SubPageHeader.Fields.Field3 = dataItem.ItemC
                    Case Is = "PageNumbering"
                        Headers.SubPageHeader.Fields.PageNumbering = dataItem.ItemC
                    Case Is = "Font", "FieldsFont"
                        Headers.SubPageHeader.Fields.FieldsFont = GetShortFontString(dataItem.ItemC)
                    Case Is = "TextColor", "FieldsColor"
                        Headers.SubPageHeader.Fields.FieldsColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "LineVisible"
                        Headers.SubPageHeader.Line.LineVisible = dataItem.ItemC
                    Case Is = "LineColor"
                        Headers.SubPageHeader.Line.LineColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "LineWidth"
                        Headers.SubPageHeader.Line.LineWidth = dataItem.ItemC
                    Case Else
                End Select
            Next

            For Each dataItem In dataPrimaryFooter
                Select Case dataItem.ItemA
                    Case Is = "FooterVisible"
                        Footers.FirstPageFooter.FooterVisible = dataItem.ItemC
                    Case Is = "Field1"
                        Footers.FirstPageFooter.Fields.Field1 = dataItem.ItemC
                    Case Is = "Field2"
                        Footers.FirstPageFooter.Fields.Field2 = dataItem.ItemC
                    Case Is = "Field3"
                        Footers.FirstPageFooter.Fields.Field3 = dataItem.ItemC
                    Case Is = "Font", "FieldsFont"
                        Footers.FirstPageFooter.Fields.FieldsFont = GetShortFontString(dataItem.ItemC)
                    Case Is = "TextColor", "FieldsColor"
                        Footers.FirstPageFooter.Fields.FieldsColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "LineVisible"
                        Footers.FirstPageFooter.Line.LineVisible = dataItem.ItemC
                    Case Is = "LineColor"
                        Footers.FirstPageFooter.Line.LineColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "LineWidth"
                        Footers.FirstPageFooter.Line.LineWidth = dataItem.ItemC
                    Case Else
                End Select
            Next

            For Each dataItem In dataSubsequentFooter
                Select Case dataItem.ItemA
                    Case Is = "FooterVisible"
                        Footers.SubPageFooter.FooterVisible = dataItem.ItemC
                    Case Is = "Field1"
                        Footers.SubPageFooter.Fields.Field1 = dataItem.ItemC
                    Case Is = "Field2"
                        Footers.SubPageFooter.Fields.Field2 = dataItem.ItemC
                    Case Is = "Field3"
                        Footers.SubPageFooter.Fields.Field3 = dataItem.ItemC
                    Case Is = "Font", "FieldsFont"
                        Footers.SubPageFooter.Fields.FieldsFont = GetShortFontString(dataItem.ItemC)
                    Case Is = "TextColor", "FieldsColor"
                        Footers.SubPageFooter.Fields.FieldsColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "LineVisible"
                        Footers.SubPageFooter.Line.LineVisible = dataItem.ItemC
                    Case Is = "LineColor"
                        Footers.SubPageFooter.Line.LineColor = GetShortColorString(dataItem.ItemC)
                    Case Is = "LineWidth"
                        Footers.SubPageFooter.Line.LineWidth = dataItem.ItemC
                    Case Else
                End Select
            Next

            LoadingProperties = False

            objXPathDocument = Nothing
            objNavigator = Nothing

        Catch exp As Exception
            ' As in LoadCommonActivitySettings, the flag is lowered on failure too.
            LoadingProperties = False
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

#End Region

#Region "Propertygrid Methods"

    ''' <summary>
    ''' Records which expandable grid entries are open. From the selected entry it climbs to the
    ''' root, then walks three levels of expandable entries depth first, adding each one's label and
    ''' Expanded state to PropGridItems in visiting order; entries under a non-expandable parent are
    ''' not visited.
    ''' </summary>
    Public Sub PropertyGridSaveLayout(ByVal objPropertyGrid As PropertyGrid)

        Try

            ' With no grid it returns before Clear, so PropGridItems keeps its earlier contents; a
            ' grid with nothing selected clears the list and leaves it empty.
            If objPropertyGrid Is Nothing Then
                Exit Sub
            End If

            Dim objPropGridItem As CPropGridItem
            Dim objGridItem, objGridParent1, objGridParent2, objGridParent3 As GridItem

            PropGridItems.Clear()
            objGridItem = objPropertyGrid.SelectedGridItem

            If objGridItem Is Nothing Then
                Exit Sub
            Else
                objGridParent1 = objGridItem

                ' The grid's entries are reached through the selected entry, so Parent is followed
                ' until it is Nothing to find the root.
                While Not objGridParent1.Parent Is Nothing
                    objGridParent1 = objGridParent1.Parent
                End While

                For Each gi1 As GridItem In objGridParent1.GridItems
                    objGridParent2 = gi1

                    If objGridParent2.Expandable Then
                        objPropGridItem = New CPropGridItem
                        objPropGridItem.Title = objGridParent2.Label
                        objPropGridItem.Expanded = objGridParent2.Expanded
                        PropGridItems.Add(objPropGridItem)

                        For Each gi2 As GridItem In objGridParent2.GridItems
                            objGridParent3 = gi2
                            If objGridParent3.Expandable Then
                                objPropGridItem = New CPropGridItem
                                objPropGridItem.Title = objGridParent3.Label
                                objPropGridItem.Expanded = objGridParent3.Expanded
                                PropGridItems.Add(objPropGridItem)

                                For Each objGridItem2 As GridItem In objGridParent3.GridItems
                                    If objGridItem2.Expandable Then
                                        objPropGridItem = New CPropGridItem
                                        objPropGridItem.Title = objGridItem2.Label
                                        objPropGridItem.Expanded = objGridItem2.Expanded
                                        PropGridItems.Add(objPropGridItem)
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

    ''' <summary>
    ''' Restores expansion states after the grid is filled. With an empty list, only the top-level
    ''' expandable entry labelled "General" is expanded. Otherwise it walks the same three levels in
    ''' the same order as PropertyGridSaveLayout, holding a cursor into PropGridItems.
    ''' </summary>
    Public Sub PropertyGridLayout(ByVal objPropertyGrid As PropertyGrid)

        Try

            Dim objGridItem, objRoot, objGridParent1, objGridParent2 As GridItem
            Dim objGridParent3 As GridItem
            Dim intPropGridItem As Integer = 0
            Dim objPropGridItem As CPropGridItem

            intPropGridItem = 0

            ' With no saved layout the walk stops at the first top-level expandable entry labelled
            ' General, after expanding it.
            If PropGridItems.Count = 0 Then
                objGridParent1 = objPropertyGrid.SelectedGridItem

                While Not objGridParent1.Parent Is Nothing
                    objGridParent1 = objGridParent1.Parent
                End While

                For Each gi1 As GridItem In objGridParent1.GridItems
                    objGridParent2 = gi1

                    If objGridParent2.Expandable Then
                        If objGridParent2.Label = "General" Then
                            objGridParent2.Expanded = True
                            Exit For
                        End If
                    End If
                Next

            Else
                objGridParent1 = objPropertyGrid.SelectedGridItem

                While Not objGridParent1.Parent Is Nothing
                    objGridParent1 = objGridParent1.Parent
                End While

                For Each gi1 As GridItem In objGridParent1.GridItems
                    objGridParent2 = gi1

                    If objGridParent2.Expandable Then
                        ' An entry takes the saved state only when its label equals the title at
                        ' the cursor, and the cursor then advances, stopping at the last item.
                        ' With saved General, Headers, Title and a grid that has Options between
                        ' General and Headers, Options matches nothing and keeps its state while
                        ' the cursor waits at Headers, so the rest still line up. Entries after
                        ' the last match keep their state unless they carry that last title.
                        If objGridParent2.Label = PropGridItems(intPropGridItem).Title Then
                            objGridParent2.Expanded = PropGridItems(intPropGridItem).Expanded
                            If intPropGridItem + 1 < PropGridItems.Count Then
                                intPropGridItem += 1
                            End If
                        End If

                        ' Children are visited whether or not their parent matched, mirroring the
                        ' save walk.
                        For Each gi2 As GridItem In objGridParent2.GridItems
                            objGridParent3 = gi2

                            If objGridParent3.Expandable Then
                                If objGridParent3.Label = PropGridItems(intPropGridItem).Title Then
                                    objGridParent3.Expanded = PropGridItems(intPropGridItem).Expanded
                                    If intPropGridItem + 1 < PropGridItems.Count Then
                                        intPropGridItem += 1
                                    End If
                                End If

                                For Each objGridItem In objGridParent3.GridItems
                                    objRoot = objGridItem

                                    If objRoot.Expandable Then
                                        If objRoot.Label = PropGridItems(intPropGridItem).Title Then
                                            objRoot.Expanded = PropGridItems(intPropGridItem).Expanded
                                            If intPropGridItem + 1 < PropGridItems.Count Then
                                                intPropGridItem += 1
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

    ''' <summary>
    ''' Selects the first non-expandable entry, searched depth first up to four levels below the
    ''' root, whose label equals strItemName. Expandable entries are only searched through, never
    ''' selected. Nothing happens while PropGridItems is empty, as before any layout has been saved
    ''' or loaded.
    ''' </summary>
    Public Sub SelectPropertyGridItem(ByVal objPropertyGrid As PropertyGrid, ByVal strItemName As String)

        Try

            Dim objGridParent0, objGridParent1, objGridParent2 As GridItem
            Dim objGridParent3, objGridItem3 As GridItem
            Dim intPropGridItem As Integer = 0
            Dim objPropGridItem As CPropGridItem

            intPropGridItem = 0

            If PropGridItems.Count > 0 Then

                objGridParent0 = objPropertyGrid.SelectedGridItem

                While Not objGridParent0.Parent Is Nothing
                    objGridParent0 = objGridParent0.Parent
                End While

                For Each gi1 As GridItem In objGridParent0.GridItems
                    objGridParent1 = gi1

                    If Not objGridParent1.Expandable Then
                        If objGridParent1.Label = strItemName Then
                            ' Exit Sub ends the search at the first match, so when two entries
                            ' share a label the one met first in this order is selected.
                            objGridParent1.Select()
                            Exit Sub
                        End If
                    Else
                        For Each gi2 As GridItem In objGridParent1.GridItems
                            objGridParent2 = gi2

                            If Not objGridParent2.Expandable Then
                                If objGridParent2.Label = strItemName Then
                                    objGridParent2.Select()
                                    Exit Sub
                                End If
                            Else
                                For Each gi3 As GridItem In objGridParent2.GridItems
                                    objGridParent3 = gi3

                                    If Not objGridParent3.Expandable Then
                                        If objGridParent3.Label = strItemName Then
                                            objGridParent3.Select()
                                            Exit Sub
                                        End If
                                    Else
                                        For Each gi4 As GridItem In objGridParent3.GridItems
                                            objGridItem3 = gi4

                                            If Not objGridItem3.Expandable Then
                                                If objGridItem3.Label = strItemName Then
                                                    objGridItem3.Select()
                                                    Exit Sub
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

#End Region

#Region "Printing Mehtods"

    ''' <summary>
    ''' Appends a page sized to the printable area of PrintDoc's default page settings, or a fixed
    ''' size when no printer is installed. The page is constructed with Pages.Count, the index it
    ''' will have, and keyed "page" plus its one-based number, so the third page gets index 2 and
    ''' key page3.
    ''' </summary>
    Public Sub AddPage()

        Dim objPrintPageSettings As Printing.PageSettings
        Dim intPageNumber As Integer
        Dim objPage As CPage

        Try

            objPrintPageSettings = PrintDoc.DefaultPageSettings
            intPageNumber = 0
            objPage = New CPage(Pages.Count)

            If PrinterInstalled() Then
                objPage.Top = objPrintPageSettings.Margins.Top
                objPage.Left = objPrintPageSettings.Margins.Left
                ' Paper sizes and margins are in hundredths of an inch. For portrait letter paper,
                ' 850 by 1100, with margins of 100, Top and Left are 100, Height is 1100 - 100 -
                ' 100 = 900 and Width is 850 - 100 - 100 = 650. Landscape swaps the paper sides
                ' first through PaperBounds.
                objPage.Height = PaperBounds(objPrintPageSettings).Height - objPrintPageSettings.Margins.Top - _
                                    objPrintPageSettings.Margins.Bottom
                objPage.Width = PaperBounds(objPrintPageSettings).Width - objPrintPageSettings.Margins.Left - _
                                    objPrintPageSettings.Margins.Right
            Else
                ' Fixed size used when no printer is installed, so pages can still be laid out.
                ' The worksheet's own margins place it: Mono's PageSettings has none without a printer.
                objPage.Top = DocumentProperties.MarginsTop
                objPage.Left = DocumentProperties.MarginsLeft
                objPage.Height = 950
                objPage.Width = 750
            End If

            Pages.Add(objPage, "page" & (Pages.Count + 1))
            objPrintPageSettings = Nothing

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

    ''' <summary>
    ''' The whole sheet in the chosen orientation, as PageSettings.Bounds gives it on Windows
    ''' (Mono's Bounds leaves the margins out).
    ''' </summary>
    Private Shared Function PaperBounds(ByVal objSettings As Printing.PageSettings) As Size
        ' Landscape swaps the paper's sides: letter at 850 by 1100 becomes 1100 by 850.
        If objSettings.Landscape Then Return New Size(objSettings.PaperSize.Height, objSettings.PaperSize.Width)
        Return New Size(objSettings.PaperSize.Width, objSettings.PaperSize.Height)
    End Function

    ''' <summary>
    ''' Copies the worksheet's saved printer, orientation, margins, paper and paper source into
    ''' PrintDoc; nothing changes when no printer is installed. Paper size and source are matched by
    ''' name against the current printer's lists, and a name the printer lacks leaves its default in
    ''' place.
    ''' </summary>
    Public Sub GetPrintSettings()

        Dim blnPaperSize, blnPaperSource, blnPrinterExists As Boolean

        Try

            FixFPUa()

            If PrinterInstalled() Then

                Try
                    ' Exceptions from FixPrinterSettings are swallowed here and below so the
                    ' remaining settings are still applied.
                    PrintAdjust.FixPrinterSettings(PrintDoc.PrinterSettings)
                Catch exp As Exception
                End Try

                blnPrinterExists = False

                ' The saved printer is used only when a name is stored and that printer is still
                ' installed; otherwise PrintDoc keeps its current printer.
                If Not DocumentProperties.PrinterName = String.Empty Then
                    If PrinterExists(DocumentProperties.PrinterName) Then
                        PrintDoc.PrinterSettings.PrinterName = DocumentProperties.PrinterName
                        Try
                            PrintAdjust.FixPrinterSettings(PrintDoc.PrinterSettings)
                        Catch exp As Exception
                        End Try
                    End If
                End If

                ' StandardPrintController prints without the status dialog that PrintDocument
                ' shows by default.
                PrintDoc.PrintController = New StandardPrintController
                PrintDoc.DocumentName = "Schoolhouse Test"
                PrintDoc.DefaultPageSettings.Landscape = DocumentProperties.Landscape
                PrintDoc.DefaultPageSettings.Margins.Left = DocumentProperties.MarginsLeft
                PrintDoc.DefaultPageSettings.Margins.Top = DocumentProperties.MarginsTop
                PrintDoc.DefaultPageSettings.Margins.Right = DocumentProperties.MarginsRight
                PrintDoc.DefaultPageSettings.Margins.Bottom = DocumentProperties.MarginsBottom

                blnPaperSize = False
                For Each objPaperSize As PaperSize In PrintDoc.PrinterSettings.PaperSizes
                    If objPaperSize.PaperName = DocumentProperties.PaperName Then
                        ' On a match the paper's size and its orientation-adjusted bounds are
                        ' recorded back in DocumentProperties; PrintPages uses the bounds for the
                        ' full-sheet picture on Mono.
                        PrintDoc.DefaultPageSettings.PaperSize = objPaperSize
                        DocumentProperties.PaperWidth = PrintDoc.DefaultPageSettings.PaperSize.Width
                        DocumentProperties.PaperHeight = PrintDoc.DefaultPageSettings.PaperSize.Height
                        DocumentProperties.BoundsWidth = PaperBounds(PrintDoc.DefaultPageSettings).Width
                        DocumentProperties.BoundsHeight = PaperBounds(PrintDoc.DefaultPageSettings).Height
                        Exit For
                    End If
                Next

                blnPaperSource = False
                For Each objPaperSource As PaperSource In PrintDoc.PrinterSettings.PaperSources
                    If objPaperSource.SourceName = DocumentProperties.PaperSource Then
                        PrintDoc.DefaultPageSettings.PaperSource = objPaperSource
                        Exit For
                    End If
                Next

                FixFPUa()

            End If

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the page setup dialog for PrintDoc. On OK with a supported paper it keeps the new
    ''' settings in PrintDoc, copies them into DocumentProperties for saving, and returns True. A
    ''' custom paper size is refused and PrintDoc gets back the earlier settings, returning False;
    ''' cancelling also returns False.
    ''' </summary>
    Public Function PageSetup() As Boolean
        Try

            Try
                PrintAdjust.FixPrinterSettings(PrintDoc.PrinterSettings)
            Catch exp As Exception
            End Try

            PageSetupDialog.Document = PrintDoc
            ' The dialog writes into PrintDoc's own settings, so a copy is kept for a refused paper.
            Dim objEarlierSettings As PageSettings = CType(PrintDoc.DefaultPageSettings.Clone, PageSettings)
            ' PageSettings margins are in hundredths of an inch. On metric regions they are
            ' multiplied by 2.54 before the dialog shows them, so 100 becomes 254. They are
            ' divided back only when the dialog is cancelled; after OK the dialog's values are
            ' kept as returned. Mono's dialog converts to and from millimetres itself.
            Dim blnMetricFix As Boolean = RegionInfo.CurrentRegion.IsMetric AndAlso Type.GetType("Mono.Runtime") Is Nothing
            If blnMetricFix Then
                PageSetupDialog.PageSettings.Margins.Top *= 2.54
                PageSetupDialog.PageSettings.Margins.Bottom *= 2.54
                PageSetupDialog.PageSettings.Margins.Left *= 2.54
                PageSetupDialog.PageSettings.Margins.Right *= 2.54
            End If
            Dim eResult As DialogResult = PageSetupDialog.ShowDialog

            If eResult = DialogResult.OK Then
                ' The paper is judged by its Kind, so any size the dialog reports as custom is
                ' refused.
                If PageSetupDialog.PageSettings.PaperSize.Kind = PaperKind.Custom Then
                    PrintDoc.DefaultPageSettings = objEarlierSettings
                    MessageBox.Show("The selected paper size is not supported.", "Page Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If

                ' The dialog's PageSettings become PrintDoc's defaults, so pages added afterwards
                ' follow the new paper and margins.
                PrintDoc.DefaultPageSettings = PageSetupDialog.PageSettings

                DocumentProperties.PaperName = PageSetupDialog.PageSettings.PaperSize.PaperName
                DocumentProperties.PaperSource = PageSetupDialog.PageSettings.PaperSource.SourceName
                DocumentProperties.PaperWidth = PageSetupDialog.PageSettings.PaperSize.Width
                DocumentProperties.PaperHeight = PageSetupDialog.PageSettings.PaperSize.Height
                ' The printer chosen in the dialog is stored too, so GetPrintSettings selects it
                ' again from DocumentProperties.
                DocumentProperties.PrinterName = PageSetupDialog.PrinterSettings.PrinterName
                DocumentProperties.Landscape = PageSetupDialog.PageSettings.Landscape
                DocumentProperties.MarginsBottom = PageSetupDialog.PageSettings.Margins.Bottom
                DocumentProperties.MarginsTop = PageSetupDialog.PageSettings.Margins.Top
                DocumentProperties.MarginsLeft = PageSetupDialog.PageSettings.Margins.Left
                DocumentProperties.MarginsRight = PageSetupDialog.PageSettings.Margins.Right
                DocumentProperties.BoundsWidth = PaperBounds(PageSetupDialog.PageSettings).Width
                DocumentProperties.BoundsHeight = PaperBounds(PageSetupDialog.PageSettings).Height

                FixFPUa()
                Return True

            Else
                If blnMetricFix Then
                    PageSetupDialog.PageSettings.Margins.Top /= 2.54
                    PageSetupDialog.PageSettings.Margins.Bottom /= 2.54
                    PageSetupDialog.PageSettings.Margins.Left /= 2.54
                    PageSetupDialog.PageSettings.Margins.Right /= 2.54
                End If
            End If
            FixFPUa()
        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Function

    ''' <summary>
    ''' Runs the print form and prints worksheets and answer keys. Without regeneration, all
    ''' worksheet copies go out as one job and all answer-key copies as another. With regeneration,
    ''' each round prints at most one of each, regenerating the content before every round after the
    ''' first. The chosen counts and collation are stored in the application settings after every
    ''' OK.
    ''' </summary>
    Public Sub Print()

        Try

            Try
                PrintAdjust.FixPrinterSettings(PrintDoc.PrinterSettings)
            Catch exp As Exception
            End Try

            Dim objFPrint As New FPrint
            Dim eResult As DialogResult
            Dim intWorksheets, intAnswerkeys, intCopies As Integer
            Dim blnTempShowAnswers As Boolean
            Dim strPrinter As String

            With objFPrint
                ' Lists every installed printer and preselects the one PrintDoc already uses.
                For Each strPrinter In PrinterSettings.InstalledPrinters
                    .cboPrinters.Items.Add(strPrinter)
                    If strPrinter = PrintDoc.PrinterSettings.PrinterName Then
                        .cboPrinters.Text = strPrinter
                    End If
                Next

                ' The checkbox decides only whether the stored counts are loaded into the form;
                ' the counts themselves are stored after every OK below.
                If MStart.Workspace.AppSettings.PrinterSettings.SaveCopySettings Then
                    .chkSaveSettings.CheckState = CheckState.Checked
                    .updnWorksheets.Value = MStart.Workspace.AppSettings.PrinterSettings.PrintWorksheets
                    .updnAnswerKeys.Value = MStart.Workspace.AppSettings.PrinterSettings.PrintAnswerKeys
                    .chkCollate.CheckState = GetCheckStateFromBoolean(MStart.Workspace.AppSettings.PrinterSettings.Collate)
                End If

                If .chkCollate.CheckState = CheckState.Checked Then
                    .picCollate.Image = .picCollateImage.Image
                Else
                    .picCollate.Image = .picNotCollateImage.Image
                End If

                ' The range box starts at All pages on every call.
                .cboPrintPages.Text = "All pages"
                eResult = .ShowDialog
                FixFPUa()

                If eResult = DialogResult.OK Then
                    ' Choosing a printer other than the layout's asks for confirmation; No ends
                    ' without printing, and Yes switches PrintDoc to it for this and later jobs.
                    If .cboPrinters.Text <> PrintDoc.PrinterSettings.PrinterName Then
                        eResult = MessageBox.Show("The printer selected is not the printer the document layout " & _
                                                "was based on which may affect the size and positioning of the " & _
                                                "document margins. It is recommended that you make your printer " & _
                                                "selection in the Page and Printer Setup dialog box prior to " & _
                                                "sending the document to the printer. Do you want to send " & _
                                                "this document to the selected printer anyway?", _
                                                "Printer Selection", _
                                                MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        If eResult = DialogResult.No Then
                            Exit Sub
                        Else
                            PrintDoc.PrinterSettings.PrinterName = .cboPrinters.Text
                        End If
                    End If
                Else
                    Exit Sub
                End If

                ' The form is hidden before any job starts, and PauseForEvents(100) follows.
                .Hide()

                PauseForEvents(100)

                intWorksheets = 0
                intAnswerkeys = 0

                MStart.Workspace.AppSettings.PrinterSettings.SaveCopySettings = _
                    GetBooleanFromCheckState(.chkSaveSettings.CheckState)

                MStart.Workspace.AppSettings.PrinterSettings.PrintWorksheets = _
                    CInt(.updnWorksheets.Value)
                intWorksheets = CInt(.updnWorksheets.Value)

                MStart.Workspace.AppSettings.PrinterSettings.PrintAnswerKeys = _
                    CInt(.updnAnswerKeys.Value)
                intAnswerkeys = CInt(.updnAnswerKeys.Value)

                ' With both counts zero nothing is printed. This and the earlier exits come before
                ' AddHandler, so no handler is left attached.
                If intWorksheets + intAnswerkeys < 1 Then
                    Exit Sub
                End If

                m_strPagesToPrint = .cboPrintPages.Text

                MStart.Workspace.AppSettings.PrinterSettings.Collate = _
                    GetBooleanFromCheckState(.chkCollate.CheckState)

                PrintDoc.PrinterSettings.Collate = GetBooleanFromCheckState(.chkCollate.CheckState)

                ' The current ShowAnswers setting is kept and restored after printing, since
                ' worksheets print with it False and answer keys with it True.
                blnTempShowAnswers = [Global].ShowAnswers

                ' PrintDoc raises PrintPage for each page of every job; the handler is removed
                ' after all jobs finish.
                AddHandler PrintDoc.PrintPage, AddressOf PrintPages

                If .chkRegenerate.CheckState = CheckState.Unchecked Then

                    If intWorksheets > 0 Then

                        [Global].ShowAnswers = False

                        ' Odd pages start at index 0, which is page 1; Even pages start at index 1
                        ' with one fewer to go. PrintPages then steps two at a time for either.
                        Select Case m_strPagesToPrint
                            Case "All pages"
                                m_intPageNumber = 0
                                m_intPagesToPrint = Pages.Count
                            Case "Odd pages"
                                m_intPageNumber = 0
                                m_intPagesToPrint = Pages.Count
                            Case "Even pages"
                                m_intPageNumber = 1
                                m_intPagesToPrint = Pages.Count - 1
                            Case Else
                                m_intPageNumber = 0
                                m_intPagesToPrint = Pages.Count
                        End Select

                        PrintDoc.OriginAtMargins = True
                        ' Copies is a Short; the whole run of worksheet copies is sent as a single
                        ' job with the chosen collation.
                        PrintDoc.PrinterSettings.Copies = CShort(intWorksheets)

                        Try
                            ' A failed worksheet job shows a general message, and the answer-key
                            ' job below is still attempted.
                            PrintDoc.Print()
                        Catch exp As Exception
                            MessageBox.Show("Printer not available.", MStart.Workspace.ApplicationName, _
                                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End Try

                    End If

                    If intAnswerkeys > 0 Then

                        [Global].ShowAnswers = True

                        Select Case m_strPagesToPrint
                            Case "All pages"
                                m_intPageNumber = 0
                                m_intPagesToPrint = Pages.Count
                            Case "Odd pages"
                                m_intPageNumber = 0
                                m_intPagesToPrint = Pages.Count
                            Case "Even pages"
                                m_intPageNumber = 1
                                m_intPagesToPrint = Pages.Count - 1
                            Case Else
                                m_intPageNumber = 0
                                m_intPagesToPrint = Pages.Count
                        End Select

                        PrintDoc.OriginAtMargins = True
                        PrintDoc.PrinterSettings.Copies = CShort(intAnswerkeys)

                        Try
                            PrintDoc.Print()
                        Catch exp As Exception
                            MessageBox.Show("Printer not available.", MStart.Workspace.ApplicationName, _
                                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End Try

                    End If

                End If

                If .chkRegenerate.CheckState = CheckState.Checked Then

                    Dim intIndex, intMax As Integer
                    intIndex = 0
                    intMax = 0

                    ' The number of rounds is the larger count. With 3 worksheets and 1 answer
                    ' key, round 1 prints a worksheet and a key, and rounds 2 and 3 each
                    ' regenerate and print one worksheet, since each count goes down as its copy
                    ' is printed.
                    If intAnswerkeys > intWorksheets Then
                        intMax = intAnswerkeys
                    Else
                        intMax = intWorksheets
                    End If

                    ' Collation is forced on in this mode, and each job is a single copy.
                    PrintDoc.PrinterSettings.Collate = True

                    For intIndex = 0 To intMax - 1

                        If intIndex > 0 Then
                            ' Regeneration goes through the workspace's active activity, while the
                            ' pages printed are this instance's Pages.
                            MStart.Workspace.ActiveActivity.Generate()
                        End If

                        If intWorksheets > 0 Then

                            [Global].ShowAnswers = False

                            Select Case m_strPagesToPrint
                                Case "All pages"
                                    m_intPageNumber = 0
                                    m_intPagesToPrint = Pages.Count
                                Case "Odd pages"
                                    m_intPageNumber = 0
                                    m_intPagesToPrint = Pages.Count
                                Case "Even pages"
                                    m_intPageNumber = 1
                                    m_intPagesToPrint = Pages.Count - 1
                                Case Else
                                    m_intPageNumber = 0
                                    m_intPagesToPrint = Pages.Count
                            End Select

                            PrintDoc.OriginAtMargins = True
                            PrintDoc.PrinterSettings.Copies = CShort(1)

                            Try
                                PrintDoc.Print()
                            Catch exp As Exception
                                MessageBox.Show("Printer not available.", MStart.Workspace.ApplicationName, _
                                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                ' A failed job shows the message and leaves the loop, so the
                                ' remaining rounds are not printed.
                                Exit For
                            End Try

                            intWorksheets -= 1

                        End If

                        If intAnswerkeys > 0 Then

                            [Global].ShowAnswers = True

                            Select Case m_strPagesToPrint
                                Case "All pages"
                                    m_intPageNumber = 0
                                    m_intPagesToPrint = Pages.Count
                                Case "Odd pages"
                                    m_intPageNumber = 0
                                    m_intPagesToPrint = Pages.Count
                                Case "Even pages"
                                    m_intPageNumber = 1
                                    m_intPagesToPrint = Pages.Count - 1
                                Case Else
                                    m_intPageNumber = 0
                                    m_intPagesToPrint = Pages.Count
                            End Select

                            PrintDoc.OriginAtMargins = True
                            PrintDoc.PrinterSettings.Copies = CShort(1)

                            Try
                                PrintDoc.Print()
                            Catch exp As Exception
                                MessageBox.Show("Printer not available.", MStart.Workspace.ApplicationName, _
                                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Exit For
                            End Try

                            intAnswerkeys -= 1

                        End If

                    Next

                End If

            End With

            ' Runs after either mode: detaches the page handler, restores ShowAnswers and redraws
            ' the active activity with the restored setting.
            RemoveHandler PrintDoc.PrintPage, AddressOf PrintPages
            FixFPUa()
            [Global].ShowAnswers = blnTempShowAnswers

            MStart.Workspace.ActiveActivity.ReDrawPage()

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

    ''' <summary>
    ''' Handles one PrintPage event: it draws the page at the cursor, moves the cursor by the
    ''' range's step, and tells the job whether more pages follow. When the range is done it resets
    ''' the index to the range's start so the next job begins there.
    ''' </summary>
    Private Sub PrintPages(ByVal obj As Object, ByVal e As Printing.PrintPageEventArgs)

        Try
            FixFPUa()
            ' Print sets OriginAtMargins, so the graphics origin is already at the margin corner;
            ' the margins are also passed on as draw offsets.
            Dim intLeft As Integer = e.PageSettings.Margins.Left
            Dim intTop As Integer = e.PageSettings.Margins.Top

            ' An index past the end draws nothing, as with Even pages on a one-page worksheet,
            ' where the job still gets its single PrintPage call.
            If Pages.Count > m_intPageNumber Then
                If Type.GetType("Mono.Runtime") Is Nothing Then
                    ' Outside Mono the page is drawn straight onto the printer graphics at zoom 1
                    ' in print mode.
                    PageDraw(Pages(m_intPageNumber), e.Graphics, intLeft, intTop, 1, False)
                Else
                    ' Mono's printer graphics place text in points but lines in hundredths of an
                    ' inch and ignore OriginAtMargins, so the whole sheet is drawn as a picture at
                    ' three times the size, as Export Page As draws it, and the picture is printed.
                    Using objSheet As New Bitmap(DocumentProperties.BoundsWidth * 3, DocumentProperties.BoundsHeight * 3)
                        Using objSheetGraphics As Graphics = Graphics.FromImage(objSheet)
                            PageDraw(Pages(m_intPageNumber), objSheetGraphics, 0, 0, 3, False)
                        End Using
                        e.Graphics.DrawImage(objSheet, 0, 0, DocumentProperties.BoundsWidth, DocumentProperties.BoundsHeight)
                    End Using
                End If
            End If

            ' Step sizes are one for All pages and two for Odd and Even. Even pages on 5 pages
            ' starts at index 1 with 4 left, then index 3 with 2 left, then index 5 with 0 left,
            ' so pages 2 and 4 print. Odd pages on 5 pages prints indices 0, 2 and 4 as the count
            ' goes 5, 3, 1, -1.
            Select Case m_strPagesToPrint
                Case "All pages"
                    m_intPageNumber += 1
                    m_intPagesToPrint -= 1
                Case "Odd pages"
                    m_intPageNumber += 2
                    m_intPagesToPrint -= 2
                Case "Even pages"
                    m_intPageNumber += 2
                    m_intPagesToPrint -= 2
                Case Else
                    m_intPageNumber += 1
                    m_intPagesToPrint -= 1
            End Select

            ' An exception above skips this, leaving HasMorePages at its default False, so the job
            ' ends after the page that failed.
            If m_intPagesToPrint > 0 Then
                e.HasMorePages = True
            Else
                If m_strPagesToPrint = "Even pages" Then
                    m_intPageNumber = 1
                Else
                    m_intPageNumber = 0
                End If
                e.HasMorePages = False
            End If

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

#End Region

#Region "Printing & Drawing Methods"

    ''' <summary>
    ''' Clears the surface to white, then draws the header, the activity body through Draw, and the
    ''' footer, in that order. Later parts paint over earlier ones where they overlap. Screen
    ''' drawing uses GenericDefault, and printing uses GenericTypographic with the system text
    ''' rendering. Both use NoClip so text is not cut at its layout rectangle. Each is a copy, since
    ''' GDI+ shares the generic formats with every DrawString that passes none.
    ''' </summary>
    Public Sub PageDraw(ByVal objPage As CPage, ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, _
                        ByVal intTopOffSet As Integer, ByVal sngZoom As Single, _
                        Optional ByVal blnScreenDraw As Boolean = False)
        Try
            Dim objStringFormat As New StringFormat

            CatchFontError()
            ' Clearing first also matters for a new bitmap such as the one PrintPages makes on
            ' Mono, which starts fully transparent.
            objGraphics.Clear(Color.White)

            If blnScreenDraw Then

                objStringFormat = CType(StringFormat.GenericDefault.Clone, StringFormat)
                ' Assigning FormatFlags replaces every flag the clone carried with NoClip alone.
                objStringFormat.FormatFlags = StringFormatFlags.NoClip
                ' TextContrast is set for screen drawing only; printing sets the text rendering
                ' hint instead.
                objGraphics.TextContrast = 3

            Else

                objStringFormat = CType(StringFormat.GenericTypographic.Clone, StringFormat)
                objStringFormat.FormatFlags = StringFormatFlags.NoClip
                objGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault

            End If

            objPage.Header.Draw(objGraphics, intLeftOffSet, intTopOffSet, sngZoom, objStringFormat)
            Draw(objPage.PageNumber, objGraphics, intLeftOffSet, intTopOffSet, sngZoom, objStringFormat)
            objPage.Footer.Draw(objGraphics, intLeftOffSet, intTopOffSet, sngZoom, objStringFormat)

        Catch exp As Exception
            MExceptionHandler.HandleException(m_strModuleName, exp)
        End Try

    End Sub

#End Region

End Class
