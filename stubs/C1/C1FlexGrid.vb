' Stand-in for the ComponentOne C1.Win.C1FlexGrid pieces the callers name: CellStyle (a named
' style with BackColor, from a grid's Styles), the style collection and AllowFreezingEnum.

Namespace C1.Win.C1FlexGrid

    Public Enum AllowFreezingEnum
        None
        Columns
        Rows
        Both
    End Enum

    Public Class CellStyle
        Private ReadOnly _name As String

        Public Sub New(ByVal name As String)
            _name = name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Public Property BackColor() As Color = Color.Empty
    End Class

    ''' <summary>A grid's named styles: Add(name) makes one (or returns the one of that name), Item(name) finds it.</summary>
    Public Class CellStyleCollection
        Private ReadOnly _styles As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)

        Public Function Add(ByVal name As String) As CellStyle
            Dim s As CellStyle = Nothing
            If Not _styles.TryGetValue(name, s) Then
                s = New CellStyle(name)
                _styles.Add(name, s)
            End If
            Return s
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As CellStyle
            Get
                Dim s As CellStyle = Nothing
                _styles.TryGetValue(name, s)
                Return s
            End Get
        End Property
    End Class

End Namespace
