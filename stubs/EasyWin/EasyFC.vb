' Stand-in for the maker's framework Easy.Win (not available): the helper functions of Easy.Win.EasyFC
' that the parts call, written from their callers.
Namespace Easy.Win
    Public Class EasyFC

        Public Enum FieldType
            Text = 0
            fvString = 0 ' the name Easy.Win.QyWeiXin uses
            Number = 1
        End Enum

        ' Doubles the quote so that a value can stand inside '...' in SQL.
        Public Shared Function SQLEncode(ByVal Value As String) As String
            If Value Is Nothing Then Return ""
            Return Value.Replace("'", "''")
        End Function

        ' The value, or DefaultValue when it is Nothing or DBNull.
        Public Shared Function IsNull(ByVal Value As Object, ByVal DefaultValue As Object, Optional ByVal Format As String = "", Optional ByVal Trim As Boolean = False) As Object
            If Value Is Nothing OrElse IsDBNull(Value) Then Return DefaultValue
            If Format <> "" Then Return Microsoft.VisualBasic.Format(Value, Format)
            If Trim AndAlso TypeOf Value Is String Then Return CStr(Value).Trim()
            Return Value
        End Function

        ' The N-th piece (from 1) of Text cut at Separator; "" past the last piece.
        Public Shared Function GetSubString(ByVal Text As String, ByVal Separator As String, ByVal N As Integer) As String
            If Text Is Nothing Then Return ""
            Dim Parts() As String = Split(Text, Separator)
            If N < 1 OrElse N > Parts.Length Then Return ""
            Return Parts(N - 1)
        End Function

        ' How many pieces Text holds when cut at Separator.
        Public Shared Function GetSubStringN(ByVal Text As String, ByVal Separator As String) As Integer
            If Text Is Nothing OrElse Text = "" Then Return 0
            Return Split(Text, Separator).Length
        End Function

        ' The pinyin initials of a Chinese text (GB2312 level-1 characters are ordered by pinyin); other characters stay.
        Public Shared Function GetChineseSpell(ByVal Text As String) As String
            Static Bounds() As Integer = {45217, 45253, 45761, 46318, 46826, 47010, 47297, 47614, 48119, 49062, 49324, 49896, 50371, 50614, 50622, 50906, 51387, 51446, 52218, 52698, 52980, 53689, 54481, 55290}
            Const Letters As String = "ABCDEFGHJKLMNOPQRSTWXYZ"
            Dim Result As New System.Text.StringBuilder
            Dim Gb As System.Text.Encoding = System.Text.Encoding.GetEncoding(936)
            For Each c As Char In If(Text, "")
                Dim b() As Byte = Gb.GetBytes(c.ToString())
                If b.Length = 2 Then
                    Dim Code As Integer = CInt(b(0)) * 256 + b(1)
                    Dim Found As Boolean = False
                    For i As Integer = 0 To Letters.Length - 1
                        If Code >= Bounds(i) AndAlso Code < Bounds(i + 1) Then Result.Append(Letters(i)) : Found = True : Exit For
                    Next
                    If Not Found Then Result.Append(c)
                Else
                    Result.Append(c)
                End If
            Next
            Return Result.ToString()
        End Function
    End Class
End Namespace
