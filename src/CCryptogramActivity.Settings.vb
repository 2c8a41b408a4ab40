' Reads and writes the activity's XML settings. LoadActivitySettings opens the file and collects
' every Name, Type and Value triple found up to three element levels below ActivitySettings into
' one flat list. It applies the names it knows to General, Decoder and BadWordChecker, and can
' also read the text block. SaveSpecificProperties writes this layout by reflecting over the
' public properties. It hands the three grouped property objects to MUtilities.SaveProperties,
' whose output lands nested inside each Property element. The flat list on load is why nested
' group members are matched by their bare names.
Imports System.Reflection
Partial Public Class CCryptogramActivity
    Inherits CTextActivity

    Private Sub LoadActivitySettings(ByVal strFilePath As String, ByVal blnLoadSettingsOnly As Boolean)
        Try
            Dim objDataItem As CDataItem
            Dim objProperties As CDataCollection
            Dim objObjects As CDataCollection
            Dim objDrawables As CDataCollection

            'Initiate class variables
            LoadCommonActivitySettings(strFilePath)
            ' Common settings were applied just above, so a file that fails to parse below still
            ' leaves them in place.
            objProperties = New CDataCollection
            objObjects = New CDataCollection
            objDrawables = New CDataCollection


            'Load xml data
            Dim objDocument As System.Xml.XPath.XPathDocument
            Try
                Dim objReaderSettings As New System.Xml.XmlReaderSettings
                ' DTD content is ignored and no resolver is set, so no external documents are
                ' fetched while reading.
                objReaderSettings.DtdProcessing = System.Xml.DtdProcessing.Ignore
                objReaderSettings.XmlResolver = Nothing
                ' XmlTextReader keeps the text's CR LF line ends, which the text layout breaks lines on.
                Using objReader As System.Xml.XmlReader = New System.Xml.XmlTextReader(strFilePath) With {.DtdProcessing = objReaderSettings.DtdProcessing, .XmlResolver = Nothing}
                    objDocument = New System.Xml.XPath.XPathDocument(objReader)
                End Using
            Catch
                ' Any read or parse failure ends the load silently, keeping the current settings
                ' apart from the common ones already applied.
                Exit Sub
            End Try

            Dim objNavigator As System.Xml.XPath.XPathNavigator = objDocument.CreateNavigator
            Dim objIterator As System.Xml.XPath.XPathNodeIterator
            Dim objChildOIterator As System.Xml.XPath.XPathNodeIterator
            Dim objChildTIterator As System.Xml.XPath.XPathNodeIterator
            Dim objChildIterator As System.Xml.XPath.XPathNodeIterator

            'populate main settings data into the datacollctions
            objIterator = objNavigator.SelectDescendants("ActivitySettings", "Schoolhouse Technologies", True)
            ' Moves to the first ActivitySettings element; only that one is read.
            objIterator.MoveNext()

            'Iterate through the activity recursing Properties.

            'Getting Parent properties
            objChildOIterator = objIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            ' Each child is a Property element whose children are one property's Name, Type and
            ' Value. A group's members sit one or two levels deeper, and the nested loops cover
            ' those levels.
            While objChildOIterator.MoveNext()
                'Getting First Child
                objChildTIterator = objChildOIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

                While objChildTIterator.MoveNext()
                    Select Case objChildTIterator.Current.Name
                        ' Name starts a new item and Value adds it to the list, so a property's
                        ' Name must come before its Type and Value. Font, Color and group entries
                        ' are saved without a Value and are never added.
                        Case "Name"
                            objDataItem = New CDataItem
                            objDataItem.ItemA = objChildTIterator.Current.Value
                        Case "Type"
                            objDataItem.ItemB = objChildTIterator.Current.Value
                        Case "Value"
                            objDataItem.ItemC = objChildTIterator.Current.Value
                            objProperties.Add(objDataItem)
                    End Select

                    ' An iterator is built for every element, including the Name, Type and Value
                    ' leaves, which simply have no element children.
                    objChildIterator = objChildTIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

                    While objChildIterator.MoveNext()
                        Select Case objChildIterator.Current.Name
                            Case "Name"
                                objDataItem = New CDataItem
                                objDataItem.ItemA = objChildIterator.Current.Value
                            Case "Type"
                                objDataItem.ItemB = objChildIterator.Current.Value
                            Case "Value"
                                objDataItem.ItemC = objChildIterator.Current.Value
                                objProperties.Add(objDataItem)
                        End Select

                        'CHILD OF CHild...
                        Dim objChildCIterator As System.Xml.XPath.XPathNodeIterator
                        objChildCIterator = objChildIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

                        While objChildCIterator.MoveNext()
                            Select Case objChildCIterator.Current.Name
                                Case "Name"
                                    objDataItem = New CDataItem
                                    objDataItem.ItemA = objChildCIterator.Current.Value
                                Case "Type"
                                    objDataItem.ItemB = objChildCIterator.Current.Value
                                Case "Value"
                                    objDataItem.ItemC = objChildCIterator.Current.Value
                                    objProperties.Add(objDataItem)
                            End Select
                        End While
                    End While
                End While
            End While


            'populate the properties and objects
            LoadingProperties = True
            ' LoadingProperties is held True while the values are applied and cleared afterwards.
            For Each objDataItem In objProperties
                Select Case objDataItem.ItemA
                    Case Is = "ActivityTextColor"
                        ' Each assignment has its own empty Catch, so one bad or unconvertible
                        ' value skips only that property.
                        Try
                            General.ActivityTextColor = MUtilities.GetShortColorString(objDataItem.ItemC)
                        Catch
                        End Try
                    Case Is = "ActivityFont"
                        Try
                            General.ActivityFont = MUtilities.GetShortFontString(objDataItem.ItemC)
                        Catch
                        End Try
                    Case Is = "LineSpacing"
                        Try
                            ' ItemC is text, so this relies on conversion to the LineSpacing type;
                            ' a failed conversion is swallowed.
                            General.LineSpacing = objDataItem.ItemC
                        Catch
                        End Try

                    Case Is = "BadWordCheck"
                        Try
                            BadWordChecker.BadWordCheck = objDataItem.ItemC
                        Catch
                        End Try
                    Case Is = "DecoderVisible"
                        Try
                            Decoder.DecoderVisible = objDataItem.ItemC
                        Catch
                        End Try
                    Case Is = "DecoderKeyFont"
                        Try
                            Decoder.DecoderKeyFont = MUtilities.GetShortFontString(objDataItem.ItemC)
                        Catch
                        End Try
                    Case Is = "DecoderKeyColor"
                        Try
                            Decoder.DecoderKeyColor = MUtilities.GetShortColorString(objDataItem.ItemC)
                        Catch
                        End Try
                    Case Is = "DecoderSolution"
                        Try
                            Decoder.DecoderSolution = objDataItem.ItemC
                        Catch
                        End Try
                    Case Is = "DecoderScript"
                        Try
                            Decoder.DecoderScript = objDataItem.ItemC
                        Catch
                        End Try
                    Case Is = "DecoderKey"
                        Try
                            Decoder.DecoderKey = objDataItem.ItemC
                        Catch
                        End Try
                    ' Any other name, including plain top-level properties saved by reflection, is
                    ' ignored.
                    Case Else
                End Select
            Next
            LoadingProperties = False
            ' A True argument stops here, so only settings are taken from a defaults file.
            If blnLoadSettingsOnly Then Exit Sub

            'Populate text block
            objIterator = objNavigator.SelectDescendants("TextBlock", "Schoolhouse Technologies", True)
            objIterator.MoveNext()
            ' Only a Text child is read; it keeps its CR LF line ends because of the reader chosen
            ' above.
            objChildIterator = objIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            While objChildIterator.MoveNext()
                Select Case objChildIterator.Current.Name
                    Case "Text"
                        Me.TextBlock.Text = objChildIterator.Current.Value
                End Select
            End While
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub


    Public Overrides Sub SaveSpecificProperties(ByVal objXMLTextWriter As System.Xml.XmlTextWriter, ByVal blnSaveSettingsOnly As Boolean)
        Try

            'Using Reflection to get properties rather than datacollection.
            Dim arrPropertyList As PropertyInfo()
            ' Lists every public property of the runtime type, including those inherited from
            ' CTextActivity.
            arrPropertyList = Me.GetType.GetProperties

            '<main setiings>
            objXMLTextWriter.WriteStartElement("ActivitySettings")

            For Each objProperty As PropertyInfo In arrPropertyList
                objXMLTextWriter.WriteStartElement("Property")
                objXMLTextWriter.WriteElementString("Name", objProperty.Name)
                objXMLTextWriter.WriteElementString("Type", objProperty.PropertyType.Name)

                ' Switches on the type's short name. Font and Color properties get no Value
                ' element. The three grouped types are written through MUtilities.SaveProperties
                ' inside this Property element, and every other property stores its ToString text
                ' as Value.
                Select Case objProperty.PropertyType.Name
                    Case Is = "Font"
                    Case Is = "Color"
                    Case Is = "CCryptogramProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.General)
                    Case Is = "CDecoderPropertiesB"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.Decoder)
                    Case Is = "CBadWordCheckProperties"
                        MUtilities.SaveProperties(objXMLTextWriter, Me.BadWordChecker)
                    Case Else
                        objXMLTextWriter.WriteElementString("Value", objProperty.GetValue(Me, Nothing).ToString)
                End Select
                objXMLTextWriter.WriteEndElement()
            Next

            objXMLTextWriter.WriteEndElement()
            '</main setiings>

            ' Beginning tag for the text block
            If blnSaveSettingsOnly Then Exit Sub
            ' Reached only for full saves, matching the text block that LoadActivitySettings reads
            ' when not limited to settings.
            objXMLTextWriter.WriteStartElement("TextBlock")
            objXMLTextWriter.WriteElementString("Text", Me.TextBlock.Text)
            objXMLTextWriter.WriteEndElement()


        Catch Ex As Exception
            ' A disk-full error, recognised by its message text, is rethrown so the caller's save
            ' can react; other errors are handled here.
            If Ex.Message.Trim = "There is not enough space on the disk." Then
                Throw
            End If
            MExceptionHandler.HandleException(m_strModuleName, Ex)
        End Try
    End Sub

End Class
