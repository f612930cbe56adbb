' Renders a byte array as decimal values, each followed by a space: {1, 255} gives "1 255 ".
Imports System.Text

Public Module ByteDisplay
    Function BytesToText(data As Byte()) As String
        Dim sb As New StringBuilder()
        For i As Int32 = 0 To (data.Length - 1)
            sb.Append(data(i) & " ")
        Next
        Return sb.ToString
    End Function

End Module
