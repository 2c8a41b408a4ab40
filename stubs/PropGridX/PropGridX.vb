Option Strict On
Option Explicit On
Imports System
Imports System.Collections
Imports System.ComponentModel

' Stand-in for PropGridX, the attributes and converter that label and order the properties shown
' in the standard Windows Forms PropertyGrid.

Namespace Global.PropGridX
    ''' <summary>
    ''' Position of a property in the grid, read by PropertiesDeluxeTypeConverter.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False)> Public Class PropertyOrderAttribute : Inherits Attribute
        Private ReadOnly m_intOrder As Integer

        Public Sub New(ByVal order As Integer)
            m_intOrder = order
        End Sub

        Public ReadOnly Property Order As Integer
            Get
                Return m_intOrder
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Caption of a property. Deriving from the framework attribute makes it the property's
    ''' DisplayName, which the PropertyGrid shows as the item's label.
    ''' </summary>
    Public Class DisplayNameAttribute : Inherits System.ComponentModel.DisplayNameAttribute
        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub
    End Class

    ''' <summary>
    ''' Expandable converter that returns the properties sorted by PropertyOrder. Properties
    ''' without the attribute follow the ordered ones, in their original order.
    ''' </summary>
    Public Class PropertiesDeluxeTypeConverter : Inherits System.ComponentModel.ExpandableObjectConverter
        Public Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes As Attribute()) As PropertyDescriptorCollection
            Dim colProperties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(value, attributes)
            Dim intCount As Integer = colProperties.Count
            Dim arrProperties(intCount - 1) As PropertyDescriptor
            Dim arrKeys(intCount - 1) As Long
            ' The key puts the original position below the order, so equal orders (and the
            ' unordered ones) keep the sequence they came in.
            For intIndex As Integer = 0 To intCount - 1
                arrProperties(intIndex) = colProperties(intIndex)
                arrKeys(intIndex) = CLng(GetOrder(arrProperties(intIndex))) * intCount + intIndex
            Next
            Array.Sort(arrKeys, arrProperties)
            Return New PropertyDescriptorCollection(arrProperties)
        End Function

        Private Shared Function GetOrder(ByVal objProperty As PropertyDescriptor) As Integer
            Dim objOrder As PropertyOrderAttribute = TryCast(objProperty.Attributes(GetType(PropertyOrderAttribute)), PropertyOrderAttribute)
            If objOrder Is Nothing Then Return Integer.MaxValue
            Return objOrder.Order
        End Function
    End Class
End Namespace
