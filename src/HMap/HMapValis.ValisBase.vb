Namespace HMap
Partial Public Class HMapValis

    ''' <summary>
    ''' Base of the objects shown in the palette's property grid. Each AddProperty call gives one
    ''' read-only row with its name, type, description and value, for one object or for several
    ''' selected together.
    ''' </summary>
    Public MustInherit Class ValisBase
        Implements ICustomTypeDescriptor

        ''' <summary>
        ''' Subclasses fill this from an entity's extended data; nothing in ValisBase reads it.
        ''' </summary>
        Protected pXData As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = Nothing
        ''' <summary>
        ''' Starts empty and grows with each AddProperty call; both GetProperties overloads return
        ''' this same collection, so the grid shows the rows in the order they were added.
        ''' </summary>
        Private pProperties As New PropertyDescriptorCollection(Nothing)

        ''' <summary>
        ''' Format and the dictionary or enum values are taken for the callers' form; none of them
        ''' passes any.
        ''' </summary>
        Public Sub AddProperty(ByVal Name As String, ByVal DisplayName As String, ByVal ValueType As Type, ByVal Description As String, ByVal Value As Object, ByVal Format As String, ByVal DictOrEnum As Object, ByVal DictOrEnumValues As Object)
            ' The Description argument becomes the grid's description text. Names are not checked,
            ' so adding the same name twice leaves two entries in the collection.
            pProperties.Add(New ValisPropertyDescriptor(Name, DisplayName, ValueType, Description, Value))
        End Sub

        ''' <summary>
        ''' Holds a value fixed when the row was added; the component passed in is never consulted,
        ''' so later changes to the object do not show.
        ''' </summary>
        Private Class ValisPropertyDescriptor
            Inherits PropertyDescriptor

            Private pType As Type
            Private pValue As Object

            Sub New(ByVal Name As String, ByVal DisplayName As String, ByVal ValueType As Type, ByVal Description As String, ByVal Value As Object)
                ' These attributes give the grid its caption, its help text and the read-only
                ' state that IsReadOnly also reports.
                MyBase.New(Name, {New DisplayNameAttribute(DisplayName), New DescriptionAttribute(Description), New ReadOnlyAttribute(True)})
                pType = ValueType
                pValue = Value
            End Sub

            ''' <summary>
            ''' Every subclass reports ValisBase here, since the descriptor does not depend on the
            ''' concrete type.
            ''' </summary>
            Public Overrides ReadOnly Property ComponentType As Type
                Get
                    Return GetType(ValisBase)
                End Get
            End Property

            Public Overrides ReadOnly Property IsReadOnly As Boolean
                Get
                    Return True
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType As Type
                Get
                    Return pType
                End Get
            End Property

            ''' <summary>
            ''' Returns the stored value whatever component is passed.
            ''' </summary>
            Public Overrides Function GetValue(component As Object) As Object
                Return pValue
            End Function

            ''' <summary>
            ''' Left empty: with IsReadOnly True the grid offers no edit, so nothing ever arrives
            ''' here.
            ''' </summary>
            Public Overrides Sub SetValue(component As Object, value As Object)
            End Sub

            ''' <summary>
            ''' No reset is offered, so ResetValue below is never needed.
            ''' </summary>
            Public Overrides Function CanResetValue(component As Object) As Boolean
                Return False
            End Function

            Public Overrides Sub ResetValue(component As Object)
            End Sub

            ''' <summary>
            ''' False means the grid never marks a value as changed from its default.
            ''' </summary>
            Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
                Return False
            End Function
        End Class

#Region "ICustomTypeDescriptor"
        Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return pProperties
        End Function

        ''' <summary>
        ''' The attribute filter is ignored; callers get every row.
        ''' </summary>
        Public Function GetProperties(attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return pProperties
        End Function

        ''' <summary>
        ''' Passing True skips custom type descriptors, so the call does not loop back into this
        ''' class.
        ''' </summary>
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
            ' No row is marked as the default property.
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

        ''' <summary>
        ''' The grid hands this object back to GetValue, which ignores it.
        ''' </summary>
        Public Function GetPropertyOwner(pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function
#End Region

    End Class

End Class
End Namespace
