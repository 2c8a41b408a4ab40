Imports System.ComponentModel, System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' Modal editor of CClozeProperties.ClozeEditor. The grid passes the CClozeProperties as
''' context.Instance; the passage is the TextBlock of the active cloze activity, whose General
''' group that is. FClozeEditor writes the hidden ClozeText, ClozeAnswerText and ClozeCutWords, and
''' the new value returned here goes through the ClozeEditor setter, which redraws the worksheet.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ClozeTextEditor
    Inherits UITypeEditor
    Private m_strModuleName As String = "ClozeTextEditor"
    Private edSvc As IWindowsFormsEditorService
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Try
            ' Without a context instance, a service provider or a cloze passage, no dialog opens
            ' and the value comes back unchanged.
            If Not context Is Nothing AndAlso Not context.Instance Is Nothing AndAlso Not provider Is Nothing Then
                Dim objProperties As CClozeProperties = TryCast(context.Instance, CClozeProperties)
                Dim objActivity As CClozeActivity = TryCast(MStart.Workspace.ActiveActivity, CClozeActivity)
                If Not objProperties Is Nothing AndAlso Not objActivity Is Nothing AndAlso objActivity.General Is objProperties _
                    AndAlso objActivity.TextBlock.Text.Trim <> String.Empty Then
                    edSvc = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                    Using objEditor As New FClozeEditor
                        objEditor.LoadCloze(objActivity.TextBlock.Text, objProperties)
                        ' Only OK writes the cloze; Cancel leaves the properties and the value as
                        ' they were.
                        If edSvc.ShowDialog(objEditor) = System.Windows.Forms.DialogResult.OK Then
                            Dim strValue As String = objEditor.SaveCloze(objProperties)
                            If Not strValue Is Nothing Then value = strValue
                        End If
                    End Using
                End If
            End If
            Return value
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
        Return value
    End Function 'EditValue
    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Try
            If Not context Is Nothing AndAlso Not context.Instance Is Nothing Then
                Return UITypeEditorEditStyle.Modal
            Else
                Return MyBase.GetEditStyle(context)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Function 'GetEditStyle
End Class
