''' <summary>
''' Holds a property name, set once through the constructor and afterwards readable only from
''' outside the class.
''' </summary>
Friend Class PropertyChangedEventArgs
    Private propertyNameValue As String

    Friend Sub New(ByVal propertyName As String)
        ' Goes through the private setter, so the name is stored in the backing field.
        Me.PropertyName = propertyName
    End Sub

    Friend Property PropertyName As String
        Get
            Return propertyNameValue
        End Get
        Private Set(ByVal value As String)
            propertyNameValue = value
        End Set
    End Property
End Class
