Imports System.Linq
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Runs code against the program's real evaluation record and always puts the record that was
''' there before back (or removes it when there was none). Tests that use it belong to the
''' "Program" collection, so they never run while another test starts the program.
''' </summary>
Friend Module EvaluationRecordHelper

    ''' <summary>
    ''' The record as the program writes it: first day and latest run day, each through
    ''' EncryptString. Offsets are days from today.
    ''' </summary>
    Friend Function RecordLines(ByVal intStartOffset As Integer, ByVal intLastRunOffset As Integer) As String()
        Return New String() {MUtilities.EncryptString(Date.Today.AddDays(intStartOffset).ToString("yyyy-MM-dd")), _
                             MUtilities.EncryptString(Date.Today.AddDays(intLastRunOffset).ToString("yyyy-MM-dd"))}
    End Function

    ''' <summary>
    ''' strLines = Nothing runs the test as a new install (no record).
    ''' </summary>
    Friend Sub WithEvaluationRecord(ByVal strLines() As String, ByVal objTest As Action)
        Dim strFile As String = MUtilities.GetEvaluationFilePath()
        Dim bytSaved() As Byte = Nothing
        If File.Exists(strFile) Then bytSaved = File.ReadAllBytes(strFile)
        Try
            If strLines Is Nothing Then
                File.Delete(strFile)
            Else
                Directory.CreateDirectory(Path.GetDirectoryName(strFile))
                File.WriteAllLines(strFile, strLines)
            End If
            objTest()
        Finally
            If bytSaved Is Nothing Then
                File.Delete(strFile)
            Else
                File.WriteAllBytes(strFile, bytSaved)
            End If
        End Try
    End Sub

End Module

Public Class MUtilitiesTests

    <Fact>
    Public Sub EvenDistributionSpreadsItemsOverColumns()
        Assert.Equal(4, MUtilities.EvenDistribution(10, 3))
    End Sub

    <Fact>
    Public Sub FontStringRoundTripsThroughTheSetterAndLeavesTextAlone()
        Dim strFamily As String = MUtilities.GetFullStyleSansSerifFont()
        Dim objTitle As New CHeaderTitleProperties
        objTitle.TitleFont = strFamily & ", 20pt, style=Bold, Italic"
        Assert.Equal(strFamily & ", 20pt, style=Bold, Italic", objTitle.TitleFont)
        Assert.True(objTitle.MyTitleFont.Bold AndAlso objTitle.MyTitleFont.Italic)
        Assert.Equal(20.0F, objTitle.MyTitleFont.SizeInPoints)
        ' The long form a Font writes is brought to the short form the setters keep.
        Assert.Equal(strFamily & ", 20pt", MUtilities.GetShortFontString(New Font(strFamily, 20).ToString))
        ' Text that is not a font comes back unchanged and the setter ignores it.
        Assert.Equal("Word Bank", MUtilities.GetShortFontString("Word Bank"))
        objTitle.TitleFont = "Word Bank"
        Assert.Equal(strFamily & ", 20pt, style=Bold, Italic", objTitle.TitleFont)
    End Sub

    <Fact>
    Public Sub ColourStringsRoundTrip()
        Assert.Equal("Red", MUtilities.GetShortColorString("Color [Red]"))
        Assert.Equal("10, 20, 30", MUtilities.GetStringFromColor(MUtilities.GetColorFromString("10, 20, 30")))
        Assert.Equal("Reddish", MUtilities.GetShortColorString("Reddish"))
        Dim objTitle As New CHeaderTitleProperties
        objTitle.TitleColor = "Reddish"
        Assert.Equal("Black", objTitle.TitleColor)
    End Sub

    <Fact>
    Public Sub GetNumericOrderSortsAndKeepsASpareLastSlot()
        Dim objList As New ListBox
        objList.Items.AddRange(New Object() {5, 3, 9})
        Dim intOrder() As Integer = MUtilities.GetNumericOrder(objList)
        Assert.Equal(3, UBound(intOrder))
        Assert.Equal(New Integer() {3, 5, 9}, intOrder.Take(3).ToArray)
    End Sub

    <Fact>
    Public Sub RandomNumbersIsAPermutation()
        Dim intNumbers(49) As Integer
        Dim objGenerator As New CRandomGenerator
        objGenerator.RandomNumbers(intNumbers)
        Assert.Equal(Enumerable.Range(0, 50).ToArray, intNumbers.OrderBy(Function(i) i).ToArray)
    End Sub

    ''' <summary>
    ''' The bad-word list is stored encoded in appsettings.xml; it must survive the settings file
    ''' and decode with the same call.
    ''' </summary>
    <Fact>
    Public Sub SimpleCryptIsSelfInverseAndSurvivesTheSettingsFile()
        Dim strWord As String = "Bad<word> & 42"
        Dim objSettings As New CAppSettings
        objSettings.BadWordList.Add(New CWordItem With {.Word = MUtilities.SimpleCrypt(strWord)})
        Assert.NotEqual(strWord, objSettings.BadWordList(0).Word)

        Dim objSerializer As New XmlSerializer(GetType(CAppSettings))
        Dim objText As New StringWriter
        objSerializer.Serialize(objText, objSettings)
        Dim objRead As CAppSettings = CType(objSerializer.Deserialize(New StringReader(objText.ToString)), CAppSettings)
        Assert.Equal(strWord, MUtilities.SimpleCrypt(objRead.BadWordList(0).Word))
    End Sub

    ''' <summary>
    ''' A property group written by SaveProperties inside a header section is read back by the
    ''' program's own loader, CActivity.LoadCommonActivitySettings.
    ''' </summary>
    <Fact>
    Public Sub SavePropertiesIsReadBackByTheWorksheetLoader()
        Dim objSaved As New CHeaderTitleProperties
        objSaved.TitleText = "Saved title"
        objSaved.TitleFont = MUtilities.GetFullStyleSansSerifFont() & ", 18pt, style=Bold"
        objSaved.TitleColor = "10, 20, 30"

        Dim strFile As String = Path.GetTempFileName
        Try
            Using objWriter As New XmlTextWriter(strFile, System.Text.Encoding.Unicode)
                objWriter.WriteStartElement("Settings", "Schoolhouse Technologies")
                objWriter.WriteStartElement("ApplicationInfo")
                objWriter.WriteElementString("Version", "1.0.0")
                objWriter.WriteEndElement()
                objWriter.WriteStartElement("Header")
                objWriter.WriteStartElement("Property")
                objWriter.WriteElementString("Name", "Title")
                objWriter.WriteElementString("Type", "CHeaderTitleProperties")
                MUtilities.SaveProperties(objWriter, objSaved)
                objWriter.WriteEndElement()
                objWriter.WriteEndElement()
                For Each strSection As String In New String() {"AdditionalHeader", "Footer", "AdditionalFooter"}
                    objWriter.WriteElementString(strSection, String.Empty)
                Next
                objWriter.WriteEndElement()
            End Using

            Dim objActivity As New CActivity
            objActivity.LoadCommonActivitySettings(strFile)
            With objActivity.Headers.FirstPageHeader.Title
                Assert.Equal("Saved title", .TitleText)
                Assert.Equal(objSaved.TitleFont, .TitleFont)
                Assert.Equal("10, 20, 30", .TitleColor)
            End With
        Finally
            File.Delete(strFile)
        End Try
    End Sub

End Class

''' <summary>
''' Evaluation rules, run against the real record in the "Program" collection so that they never
''' change the record while the program under test is starting.
''' </summary>
<Collection("Program")>
Public Class EvaluationTests

    <Fact>
    Public Sub IsExpiredDateReadsTheSaveDateAgainstTheEvaluation()
        WithEvaluationRecord(RecordLines(-5, 0),
            Sub()
                Assert.False(MUtilities.IsExpiredDate(MUtilities.EncryptString(Date.Today.ToShortDateString)))
                Assert.True(MUtilities.IsExpiredDate(MUtilities.EncryptString(Date.Today.AddDays(30).ToShortDateString)))
                Assert.True(MUtilities.IsExpiredDate(MUtilities.EncryptString(Date.Today.AddDays(-10).ToShortDateString)))
                Assert.True(MUtilities.IsExpiredDate("not a key"))
            End Sub)
    End Sub

    <Fact>
    Public Sub NewInstallIsOnDayOneAndKeepsItsStartDay()
        WithEvaluationRecord(Nothing,
            Sub()
                Assert.Equal(0, MUtilities.GetElapsedEvaluationDays())
                Assert.True(File.Exists(MUtilities.GetEvaluationFilePath()))
                Assert.Equal(0, MUtilities.GetElapsedEvaluationDays())
            End Sub)
    End Sub

    ''' <summary>
    ''' What FEvaluation, which decides whether the program may go on, makes of the record.
    ''' </summary>
    <Theory>
    <InlineData(-3, -1, True, 27)>
    <InlineData(-31, 0, False, -1)>
    <InlineData(-10, 5, False, -41)>
    Public Sub EvaluationFormContinuesOnlyWithinTheTrial(ByVal intStart As Integer, ByVal intLastRun As Integer,
                                                         ByVal blnContinue As Boolean, ByVal intDaysLeft As Integer)
        WithEvaluationRecord(RecordLines(intStart, intLastRun),
            Sub()
                Using frmEvaluation As New FEvaluation
                    ' Raises Load (where FEvaluation decides) without opening a window.
                    GetType(Form).GetMethod("OnLoad", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                        .Invoke(frmEvaluation, New Object() {EventArgs.Empty})
                    Assert.Equal(blnContinue, frmEvaluation.btnContinue.Enabled)
                    Assert.Equal(intDaysLeft, frmEvaluation.TrialDaysLeft)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub DamagedEvaluationRecordEndsTheTrial()
        WithEvaluationRecord(New String() {"edited", "by hand"},
            Sub() Assert.True(MUtilities.GetElapsedEvaluationDays() > 28))
    End Sub

End Class
