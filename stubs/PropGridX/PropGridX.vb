Option Strict On
Option Explicit On
Imports System
Imports System.Collections
Namespace Global.PropGridX
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False)> Public Class PropertyOrderAttribute : Inherits Attribute
        Public Sub New(ByVal order As Integer)
        End Sub
        Public ReadOnly Property Order As Integer
            Get
            End Get
        End Property
    End Class
    ' Deriving from the framework attribute lets the standard PropertyGrid show the name.
    Public Class DisplayNameAttribute : Inherits System.ComponentModel.DisplayNameAttribute
        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub
    End Class
    Public Class PropertiesDeluxeTypeConverter : Inherits System.ComponentModel.ExpandableObjectConverter
    End Class
End Namespace
