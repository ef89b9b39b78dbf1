' Stand-in for the Office shared library (office.dll, Microsoft.Office.Core), which can't be had here:
' the enums that the report code passes to the Excel and Word stand-ins, and the custom document
' properties both of them keep.
Namespace Microsoft.Office.Core
    Public Enum MsoDocProperties
        msoPropertyTypeString = 4
    End Enum
    Public Enum MsoPresetTexture
        msoTextureCanvas = 1
    End Enum
    Public Enum MsoGradientStyle
        msoGradientHorizontal = 1
    End Enum
    Public Enum MsoTriState
        msoFalse = 0
        msoTrue = -1
    End Enum

    ' Custom document properties: name and value, added and read back.
    Public Class DocumentProperties
        Implements IEnumerable
        Private ReadOnly m_lProps As New List(Of DocumentProperty)
        Public Function Add(ByVal Name As String, ByVal LinkToContent As Boolean, Optional ByVal Type As Object = Nothing, Optional ByVal Value As Object = Nothing, Optional ByVal LinkSource As Object = Nothing) As DocumentProperty
            Dim p As New DocumentProperty With {.Name = Name, .Value = Value}
            m_lProps.Add(p)
            Return p
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return m_lProps.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_lProps.GetEnumerator()
        End Function
    End Class

    Public Class DocumentProperty
        Public Property Name As String
        Public Property Value As Object
    End Class
End Namespace
