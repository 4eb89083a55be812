' Working replacement for the maker's library TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor: a base
' class whose AddProperty'd properties a PropertyGrid shows and edits.
Imports System.ComponentModel

Namespace Global.TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor
    Public Class TORTERIOTypeDesc
        Implements ICustomTypeDescriptor

        Private ReadOnly pValues As New Dictionary(Of String, Object)
        Private ReadOnly pProps As New PropertyDescriptorCollection(Nothing)

        ''' <summary>
        ''' Adds a property. Editor is a UITypeEditor (or its Type) and Converter a TypeConverter (or
        ''' its Type); Nothing takes those of PropType.
        ''' </summary>
        Public Sub AddProperty(Name As String, DisplayName As String, PropType As Type, Description As String, Value As Object, Optional Category As String = "", Optional Editor As Object = Nothing, Optional Converter As Object = Nothing, Optional IsReadOnly As Boolean = False)
            Dim attrs As New List(Of Attribute) From {New DisplayNameAttribute(DisplayName), New DescriptionAttribute(Description), New ReadOnlyAttribute(IsReadOnly)}
            If Category <> "" Then attrs.Add(New CategoryAttribute(Category))
            If Editor IsNot Nothing Then attrs.Add(New EditorAttribute(If(TypeOf Editor Is Type, DirectCast(Editor, Type), Editor.GetType), GetType(Drawing.Design.UITypeEditor)))
            If Converter IsNot Nothing Then attrs.Add(New TypeConverterAttribute(If(TypeOf Converter Is Type, DirectCast(Converter, Type), Converter.GetType)))
            Dim old As PropertyDescriptor = pProps.Find(Name, False)
            If old IsNot Nothing Then pProps.Remove(old)
            pProps.Add(New DynPropertyDescriptor(Name, PropType, IsReadOnly, attrs.ToArray))
            pValues(Name) = Value
        End Sub

        ''' <summary>The value of the named property; Nothing for an unknown name.</summary>
        Default Public Property Item(Name As String) As Object
            Get
                Dim value As Object = Nothing
                pValues.TryGetValue(Name, value)
                Return value
            End Get
            Set(value As Object)
                pValues(Name) = value
            End Set
        End Property

        Private Class DynPropertyDescriptor
            Inherits PropertyDescriptor
            Private ReadOnly pType As Type
            Private ReadOnly pReadOnly As Boolean

            Public Sub New(Name As String, PropType As Type, IsReadOnly As Boolean, Attrs As Attribute())
                MyBase.New(Name, Attrs)
                pType = PropType
                pReadOnly = IsReadOnly
            End Sub

            Public Overrides ReadOnly Property ComponentType As Type
                Get
                    Return GetType(TORTERIOTypeDesc)
                End Get
            End Property
            Public Overrides ReadOnly Property IsReadOnly As Boolean
                Get
                    Return pReadOnly
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType As Type
                Get
                    Return pType
                End Get
            End Property
            Public Overrides Function GetValue(component As Object) As Object
                Return DirectCast(component, TORTERIOTypeDesc)(Name)
            End Function
            Public Overrides Sub SetValue(component As Object, value As Object)
                DirectCast(component, TORTERIOTypeDesc)(Name) = value
                OnValueChanged(component, EventArgs.Empty)
            End Sub
            Public Overrides Function CanResetValue(component As Object) As Boolean
                Return False
            End Function
            Public Overrides Sub ResetValue(component As Object)
            End Sub
            Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
                Return False
            End Function
        End Class

#Region "ICustomTypeDescriptor"
        Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return pProps
        End Function
        Public Function GetProperties(attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return pProps
        End Function
        Public Function GetPropertyOwner(pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function
        Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
            Return TypeDescriptor.GetAttributes(Me, True)
        End Function
        Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
            Return TypeDescriptor.GetClassName(Me, True)
        End Function
        Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
            Return TypeDescriptor.GetComponentName(Me, True)
        End Function
        Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
            Return TypeDescriptor.GetConverter(Me, True)
        End Function
        Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
            Return TypeDescriptor.GetDefaultEvent(Me, True)
        End Function
        Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
            Return Nothing
        End Function
        Public Function GetEditor(editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
            Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function
        Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, True)
        End Function
        Public Function GetEvents(attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, attributes, True)
        End Function
#End Region
    End Class
End Namespace
