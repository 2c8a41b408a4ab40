Imports System.Text
Imports System.Xml

''' <summary>
''' The page model: capsule geometry, header layout (and the work area it leaves) and the header and
''' footer settings written by SavePropertiesEx and read back by CActivity's loader.
''' </summary>
Public Class PageModelTests

    ''' <summary>
    ''' The page point maps to screen as zoom times the coordinate minus the offset: 100 × 2 − 10 =
    ''' 190 and 100 × 2 − 20 = 180. The half-width is 0.4 × CellWidth × zoom = 0.4 × 10 × 2 = 8.
    ''' </summary>
    <Fact>
    Public Sub CapsuleSidesAreParallelInsideTheCellOnScreen()
        ' From (100, 100) to (130, 140) in page units: a 3-4-5 slope. At zoom 2 with offsets
        ' (10, 20) the centres are (190, 180) and (250, 260), and 0.4 of a cell is 8.
        Dim objCapsule As New CCapsule With {.X1 = 100, .Y1 = 100, .X2 = 130, .Y2 = 140, .CellWidth = 10}
        objCapsule.GetCapsuleDimensions(2, 10, 20)

        ' The direction is (60, 80) / 100 = (0.6, 0.8), so the side normal is (0.8, −0.6). The
        ' left side is each centre plus 8 × (0.8, −0.6) = (6.4, −4.8), giving 190 + 6.4 = 196.4
        ' and 180 − 4.8 = 175.2.
        AssertLine(objCapsule.LineL, 196.4, 175.2, 256.4, 255.2)
        ' The right side is each centre minus the same (6.4, −4.8) step, so the two sides stay 16
        ' apart and parallel.
        AssertLine(objCapsule.LineR, 183.6, 184.8, 243.6, 264.8)
        ' The end curves join the sides and bulge as far beyond the first and last centres.
        AssertPoint(objCapsule.BezierStart.Point1, 196.4, 175.2)
        ' The start curve runs from the left side's first point to the right side's first point,
        ' closing the capsule at that end.
        AssertPoint(objCapsule.BezierStart.Point4, 183.6, 184.8)
        ' At t = 0.5 the curve reaches 8 back along the direction: 190 − 8 × 0.6 = 185.2 and 180 −
        ' 8 × 0.8 = 173.6.
        AssertPoint(BezierMiddle(objCapsule.BezierStart), 185.2, 173.6)
        ' The end bulges 8 forward from the last centre: 250 + 4.8 = 254.8 and 260 + 6.4 = 266.4.
        AssertPoint(BezierMiddle(objCapsule.BezierEnd), 254.8, 266.4)

        ' GetLineDimensions is called separately and fills LineC, the plain centre-to-centre line,
        ' with the same page-to-screen mapping.
        objCapsule.GetLineDimensions(2, 10, 20)
        AssertLine(objCapsule.LineC, 190, 180, 250, 260)

        ' A one-letter word gets a circle round the letter rather than undefined points.
        objCapsule.X2 = 100
        ' With both ends at one point the direction length is zero. The expected points treat the
        ' direction as (1, 0).
        objCapsule.Y2 = 100
        objCapsule.GetCapsuleDimensions(2, 10, 20)
        ' With both centres at (190, 180), the caps reach 8 to the left (182) and 8 to the right
        ' (198), making a circle of radius 8.
        AssertPoint(BezierMiddle(objCapsule.BezierStart), 182, 180)
        AssertPoint(BezierMiddle(objCapsule.BezierEnd), 198, 180)
    End Sub

    <Fact>
    Public Sub HeaderHeightFollowsTheShownPartsAndTheWorkAreaStartsBelowIt()
        Dim objActivity As New CActivity
        Dim objFirst As CHeaderFirstPageProperties = objActivity.Headers.FirstPageHeader
        objFirst.Instructions.InstructionsVisible = "No"
        objFirst.Quotation.QuotationVisible = "No"
        ' AddNewPage returns the page's work-area table, which is kept here. Later SetupDocument
        ' calls must move this same object.
        Dim objWorkArea As CTable = objActivity.AddNewPage()
        Dim objPage As CPage = objActivity.Pages(0)
        Dim sngTitleOnly As Single = objPage.Header.Height

        Assert.True(sngTitleOnly > 0)
        ' The work area starts a fixed 20 units below the header's bottom edge.
        Assert.Equal(objPage.Header.Top + sngTitleOnly + 20, objWorkArea.Top)

        objFirst.Instructions.InstructionsVisible = "Yes"
        ' Changing a visibility setting does not re-lay the page out by itself. SetupDocument
        ' recomputes the header height on the existing page objects.
        objActivity.SetupDocument()
        Dim sngWithInstructions As Single = objPage.Header.Height
        Assert.True(sngWithInstructions > sngTitleOnly)

        objFirst.Quotation.QuotationVisible = "Yes"
        objActivity.SetupDocument()
        Assert.True(objPage.Header.Height > sngWithInstructions)

        objFirst.HeaderVisible = "No"
        objActivity.SetupDocument()
        Assert.False(objPage.Header.Visible)
        ' A hidden header takes no height, so only the 20-unit gap stays above the work area.
        Assert.Equal(0.0F, objPage.Header.Height)
        Assert.Equal(objPage.Top + 20, objWorkArea.Top)
    End Sub

    <Fact>
    Public Sub LaterPagesShowTheirPageNumberInTheChosenField()
        Dim objActivity As New CActivity
        objActivity.Headers.SubPageHeader.Fields.Field1 = "Spelling"
        ' The expected labels show that Field3's text gives way to the page number on later pages.
        objActivity.Headers.SubPageHeader.Fields.Field3 = "replaced"
        objActivity.AddNewPage()
        objActivity.AddNewPage()
        objActivity.AddNewPage()

        Dim objHeader As CHeader = objActivity.Pages(2).Header
        ' The header holds just these two labels, in this order: the field text, then the page
        ' number.
        Dim strTexts As String() = objHeader.Labels.Cast(Of CLabel).Select(Function(l) l.Text).ToArray
        Assert.Equal(New String() {"Spelling", "Page 3"}, strTexts)
        ' The page number label is right-aligned (Far).
        Assert.Equal(StringAlignment.Far, objHeader.Labels.Cast(Of CLabel).Last.Format.Alignment)
        ' Later pages keep the same 20-unit gap between header and work area.
        Assert.Equal(objActivity.Pages(2).WorkArea.Top, objHeader.Top + objHeader.Height + 20)
    End Sub

    <Fact>
    Public Sub HeaderAndFooterSettingsComeBackThroughTheWorksheetLoader()
        ' A family that exists on this machine is used, so the loaded font keeps the 14 pt size
        ' asked for below.
        Dim strFamily As String = MUtilities.GetFullStyleSansSerifFont()
        Dim objSaved As New CActivity
        With objSaved.Headers.FirstPageHeader
            .AnswerKeyImage = "No"
            .Title.TitleText = "Week 3"
            .Fields.Field4 = "Score:"
            ' Colours are saved as names and come back as Color values through MyFieldsColor.
            .Fields.FieldsColor = "Red"
            .HeaderPicture.PictureAlign = "Right"
            ' Only the picture's size is compared after loading, so a blank 4 × 3 bitmap is
            ' enough.
            .HeaderPicture.Picture = New Bitmap(4, 3)
            .Lines.LineWidth = "3"
        End With
        objSaved.Headers.SubPageHeader.Fields.PageNumbering = "Left"
        objSaved.Headers.SubPageHeader.Fields.FieldsFont = strFamily & ", 14pt"
        objSaved.Footers.FirstPageFooter.FooterVisible = "No"
        objSaved.Footers.FirstPageFooter.Fields.Field2 = "Class 4B"
        objSaved.Footers.SubPageFooter.Line.LineColor = "Blue"

        ' The temp file is removed in Finally even if an assertion fails.
        Dim strFile As String = Path.GetTempFileName()
        Try
            WriteHeadersAndFooters(objSaved, strFile)
            Dim objLoaded As New CActivity
            objLoaded.LoadCommonActivitySettings(strFile)

            With objLoaded.Headers.FirstPageHeader
                Assert.Equal("No", .AnswerKeyImage)
                Assert.Equal("Week 3", .Title.TitleText)
                Assert.Equal("Score:", .Fields.Field4)
                ' Colours are compared by ARGB because Color equality also compares how the colour
                ' was made, and Color.Red differs from an equal value built from ARGB.
                Assert.Equal(Color.Red.ToArgb, .Fields.MyFieldsColor.ToArgb)
                Assert.Equal("Right", .HeaderPicture.PictureAlign)
                Assert.Equal(New Size(4, 3), .HeaderPicture.Picture.Size)
                Assert.Equal("3", .Lines.LineWidth)
            End With
            Assert.Equal("Left", objLoaded.Headers.SubPageHeader.Fields.PageNumbering)
            Assert.Equal(14.0F, objLoaded.Headers.SubPageHeader.Fields.MyFieldsFont.SizeInPoints)
            Assert.Equal("No", objLoaded.Footers.FirstPageFooter.FooterVisible)
            Assert.Equal("Class 4B", objLoaded.Footers.FirstPageFooter.Fields.Field2)
            Assert.Equal(Color.Blue.ToArgb, objLoaded.Footers.SubPageFooter.Line.MyLineColor.ToArgb)
        Finally
            File.Delete(strFile)
        End Try
    End Sub

    ''' <summary>A saved header picture that is no longer a picture is reported, and the worksheet's later changes redraw it.</summary>
    <Fact>
    Public Sub ASettingThatCannotBeAppliedLeavesLaterChangesRedrawing()
        Dim strPicture As String = Path.GetTempFileName()
        Dim strFile As String = Path.GetTempFileName()
        Try
            Using objImage As New Bitmap(4, 3)
                objImage.Save(strPicture, Imaging.ImageFormat.Png)
            End Using
            Dim objSaved As New CActivity
            objSaved.Headers.FirstPageHeader.HeaderPicture.ImagePath = strPicture
            ' The settings file records the picture's path, and the file there is then overwritten
            ' with text. The loader must therefore fail to apply that one setting.
            WriteHeadersAndFooters(objSaved, strFile)
            File.WriteAllText(strPicture, "not a picture")
            Dim objLoaded As New CActivity
            objLoaded.LoadCommonActivitySettings(strFile)
            ' The loading flag must be cleared even after a failed setting. Otherwise the
            ' worksheet would not redraw on later changes.
            Assert.False(objLoaded.LoadingProperties)
        Finally
            File.Delete(strPicture)
            File.Delete(strFile)
        End Try
    End Sub

    ''' <summary>
    ''' The envelope and the four sections as CActivity.SaveDataToXML writes them (that method also
    ''' needs the main window, which these tests do not start).
    ''' </summary>
    Private Shared Sub WriteHeadersAndFooters(ByVal objActivity As CActivity, ByVal strFile As String)
        ' Unicode encoding and this element layout match what LoadCommonActivitySettings reads
        ' back.
        Using objWriter As New XmlTextWriter(strFile, Encoding.Unicode)
            objWriter.WriteStartDocument()
            objWriter.WriteStartElement("Settings", "Schoolhouse Technologies")
            objWriter.WriteStartElement("ApplicationInfo")
            objWriter.WriteElementString("Version", "3.0.0")
            objWriter.WriteEndElement()
            ' Each section element wraps what SavePropertiesEx writes. The four names tell the
            ' loader which header or footer the settings belong to.
            objWriter.WriteStartElement("Header")
            objActivity.Headers.FirstPageHeader.SavePropertiesEx(objWriter)
            objWriter.WriteEndElement()
            objWriter.WriteStartElement("AdditionalHeader")
            objActivity.Headers.SubPageHeader.SavePropertiesEx(objWriter)
            objWriter.WriteEndElement()
            objWriter.WriteStartElement("Footer")
            objActivity.Footers.FirstPageFooter.SavePropertiesEx(objWriter)
            objWriter.WriteEndElement()
            objWriter.WriteStartElement("AdditionalFooter")
            objActivity.Footers.SubPageFooter.SavePropertiesEx(objWriter)
            objWriter.WriteEndElement()
            ' This closes the root Settings element opened above.
            objWriter.WriteEndElement()
            objWriter.WriteEndDocument()
        End Using
    End Sub

    ''' <summary>
    ''' The cubic Bézier at t = 0.5, (P1 + 3·P2 + 3·P3 + P4) / 8, is the point of widest bulge of a
    ''' symmetric end cap.
    ''' </summary>
    Private Shared Function BezierMiddle(ByVal objCurve As CBezierCurve) As PointF
        Return New PointF((objCurve.Point1.X + 3 * objCurve.Point2.X + 3 * objCurve.Point3.X + objCurve.Point4.X) / 8, _
                          (objCurve.Point1.Y + 3 * objCurve.Point2.Y + 3 * objCurve.Point3.Y + objCurve.Point4.Y) / 8)
    End Function

    ''' <summary>
    ''' The values are compared rounded to three decimal places, so Single rounding in the geometry
    ''' does not fail the test.
    ''' </summary>
    Private Shared Sub AssertPoint(ByVal ptActual As PointF, ByVal sngX As Single, ByVal sngY As Single)
        Assert.Equal(sngX, ptActual.X, 3)
        Assert.Equal(sngY, ptActual.Y, 3)
    End Sub

    ''' <summary>
    ''' Both end points of the line are checked, each to three decimal places.
    ''' </summary>
    Private Shared Sub AssertLine(ByVal objLine As CLine, ByVal sngX1 As Single, ByVal sngY1 As Single, ByVal sngX2 As Single, ByVal sngY2 As Single)
        AssertPoint(New PointF(objLine.X1, objLine.Y1), sngX1, sngY1)
        AssertPoint(New PointF(objLine.X2, objLine.Y2), sngX2, sngY2)
    End Sub

End Class
