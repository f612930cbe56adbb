''' <summary>
''' Turns a packed binary record into one string per column. DecodeRecordFields walks the byte array
''' as a run of fields, each made of a column index byte, a type code byte and a payload whose size
''' depends on the type. Each field's decoded text goes into the slot named by its column index, so
''' fields may come in any order. Columns that no field mentions stay as empty strings.
''' </summary>
Public Module RecordDecoder
    Public ColumnNames As String()
    Public RawBuffer As Byte()
    Public ColumnAliases As String()
    Public DefaultValues As String()
    Public RecordData As Byte()
    Public IndexData As Byte()
    Public StatusMessage As String = ""
    Public RecordCount As Integer

    ''' <summary>
    ''' Returns exactly columnCount strings. If parsing throws, for example by reading past the end
    ''' of data or by a column index at or above columnCount, a message box is shown and the partly
    ''' filled array is still returned.
    ''' </summary>
    Function DecodeRecordFields(ByRef data() As Byte, ByVal columnCount As Integer) As String()
        'data() ... input binary
        'columnCount ... number of columns
        'result() ... output object
        Dim i, j As Integer
        Dim k, t As Byte
        Dim result(columnCount - 1) As String   'result is returned

        Try
            ' Pre-filling with empty strings means columns absent from the record come back as ""
            ' rather than Nothing.
            For i = 0 To UBound(result)
                result(i) = ""
            Next

            ' A Nothing buffer yields the all-empty array.
            If data Is Nothing Then
            Else
                i = 0
                While i <= UBound(data)
                    ' Each field header is two bytes: the target column index, then the type code
                    ' that picks the payload layout below.
                    k = data(i)
                    t = data(i + 1)
                    i = i + 2
                    Select Case t
                        Case TypeCodes.dtTEXT, TypeCodes.dtMEMO 'Char
                            Dim cnt As Integer
                            cnt = data(i)
                            i = i + 1
                            ' A length byte of 0 means an empty string with no payload bytes
                            ' following.
                            If cnt = 0 Then
                                result(k) = ""
                                Continue While
                            End If

                            ' 255 escapes to a 16-bit length stored low byte first in the next two
                            ' bytes: 255, 44, 1 gives 1*256+44 = 300 bytes of text, decoded with
                            ' the platform default encoding.
                            If cnt = 255 Then
                                cnt = data(i + 1) * 256 + data(i)
                                i = i + 2
                            End If

                            Dim val(cnt - 1) As Byte
                            For j = 0 To UBound(val)
                                val(j) = data(i + j)
                            Next
                            i = i + cnt
                            result(k) = System.Text.Encoding.Default.GetString(val)
                        Case TypeCodes.dtBIT 'Boolean
                            If data(i) = 0 Then
                                result(k) = "0"
                            Else : result(k) = "1"
                            End If
                            i += 1
                        Case TypeCodes.dtBYTE 'Byte
                            result(k) = data(i).ToString
                            i = i + 1
                        Case TypeCodes.dtINT16 'short
                            result(k) = BitConverter.ToInt16(data, i).ToString
                            i = i + 2
                        Case TypeCodes.dtINT32 'integer
                            result(k) = BitConverter.ToInt32(data, i).ToString
                            i = i + 4
                        Case TypeCodes.dtCs64
                            ' The stored integer carries four implied decimal places, so 123450
                            ' becomes 12.345; the / operator yields a Double.
                            result(k) = (BitConverter.ToInt64(data, i) / 10000).ToString
                            i = i + 8
                        Case TypeCodes.dtSing: result(k) = BitConverter.ToSingle(data, i).ToString : i = i + 4
                        Case TypeCodes.dtDoub: result(k) = BitConverter.ToDouble(data, i).ToString : i = i + 8
                        Case TypeCodes.dtINT64 'int64
                            result(k) = BitConverter.ToInt64(data, i).ToString
                            i = i + 8
                        Case TypeCodes.dtDtime 'DateTime
                            Dim d As DateTime
                            ' The eight bytes are a DateTime in its ToBinary form, written out as
                            ' digits only, such as 20240131235900.
                            d = DateTime.FromBinary(BitConverter.ToInt64(data, i))
                            result(k) = d.ToString("yyyyMMddHHmmss")
                            i = i + 8
                        Case TypeCodes.dtSD 'Date=Minutes from 1997/03/20
                            Dim minutes As Integer = BitConverter.ToInt32(data, i)
                            ' The value counts minutes from 1997-03-20, so 1440 gives 1997-03-21;
                            ' only the date part is kept.
                            Dim de As DateTime = DateAdd(DateInterval.Minute, minutes, New Date(1997, 3, 20))
                            result(k) = de.ToString("yyyy-MM-dd")
                            i = i + 4
                        Case TypeCodes.dtSTIME 'Time
                            Dim d As DateTime
                            Dim delta As Single = BitConverter.ToSingle(data, i)
                            ' d starts at the default DateTime, midnight of day one, and the
                            ' Single is a fraction of a day: 0.5 adds twelve hours and prints
                            ' 12:00.
                            d = d.AddDays(delta)
                            result(k) = d.ToString("HH:mm")
                            i = i + 4
                        Case TypeCodes.dtTXT8 'Utf8,length:1byte
                            ' One length byte, then that many UTF-8 bytes.
                            j = data(i)
                            result(k) = System.Text.Encoding.UTF8.GetString(data, i + 1, j)
                            i = i + 1 + j
                        Case TypeCodes.dtTXT16 'Utf8,length:2byte
                            ' Same layout with a two-byte unsigned length read by BitConverter.
                            j = BitConverter.ToUInt16(data, i)
                            result(k) = System.Text.Encoding.UTF8.GetString(data, i + 2, j)
                            i = i + 2 + j
                        Case TypeCodes.dtTXT24 'Utf8,length:3byte
                            ' The three length bytes go into a four-byte buffer whose top byte
                            ' stays zero, so ToInt32 reads them as a 24-bit length.
                            Dim b(3) As Byte
                            For j = 0 To 2
                                b(j) = data(i + j)
                            Next
                            j = BitConverter.ToInt32(b, 0)
                            result(k) = System.Text.Encoding.UTF8.GetString(data, i + 3, j)
                            i = i + 3 + j
                        ' These codes, and any code not listed, consume no payload, so the next
                        ' header is read straight after this one.
                        Case 11 'money
                        Case 13 'Gigit
                        Case 14 'N
                        Case 15 'Varnum
                        Case 16 'GUID
                        Case 17 'ID
                        Case 18 'ByteArray
                        Case 19 'ID
                        Case 20 'DateTimeOffset
                        Case 21 'TimeSpan
                        Case 23 'zero
                        Case 24 'one
                    End Select
                End While
            End If
        Catch ex As Exception
            MessageBox.Show("Corrupted Data")
        End Try
        Return result
    End Function
End Module
