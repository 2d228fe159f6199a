''' <summary>
''' Derives a 29-character key from two strings by combining their character codes position by
''' position. GenerateSecureKey turns each input into a list of Asc codes. For every output slot it
''' multiplies one token code by one CD-key code, adds a fixed offset and reduces the result to a
''' digit or an uppercase letter. GetStringFromStringArray then joins the slots into the returned
''' string, so the same pair of inputs always yields the same key and no state is kept between
''' calls.
''' </summary>
Public Class KeyGen
    ''-- create new Key if possible for the given token

    Public Function GenerateSecureKey(ByVal TokenSerial As String, ByVal CDKEY As String) As String
        ' Precondition: TokenSerial needs at least 8 characters and CDKEY at least 29, because the
        ' slots read token indexes 0 to 7 and CD-key indexes up to 28. Shorter input makes the
        ' list indexer throw, and nothing here catches it; characters beyond those positions are
        ' ignored.
        Dim i As Integer
        Dim Arr_TokenSerial, Arr_CDKey, Arr_SecureKey As ArrayList
        Arr_TokenSerial = New ArrayList
        Arr_CDKey = New ArrayList
        Arr_SecureKey = New ArrayList

        For i = 0 To TokenSerial.Length - 1
            Arr_TokenSerial.Add(Asc(TokenSerial.Substring(i, 1)))
        Next
        For i = 0 To CDKEY.Length - 1
            Arr_CDKey.Add(Asc(CDKEY.Substring(i, 1)))
        Next
        ' Pre-fills 29 placeholder slots because the ArrayList indexer can only replace existing
        ' items, not append new ones.
        For i = 1 To 29
            Arr_SecureKey.Add(" ")
        Next
        ' The result has the pattern ddddd-LLLLL-ddddd-LLLLL-ddddd: slots 1-5, 13-17 and 25-29 are
        ' digits and slots 7-11 and 19-23 are letters. Each Case fills only its own slot, so the
        ' order of the Case blocks does not matter.
        For i = 1 To 29
            Select Case i
                Case 6, 12, 18, 24
                    ''-- create the character 'minus' ( '-' )
                    Arr_SecureKey(i - 1) = "-"
                Case 13
                    ' Digit slots compute (token code × CD-key code + offset) Mod 10; for example,
                    ' codes 65 and 66 give 65*66+7 = 4297, so this slot becomes 7. The value is
                    ' stored as an Integer and becomes text only when joined.
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(2)) * Int(Arr_CDKey(3)) + 7) Mod 10)
                Case 14
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(4)) * Int(Arr_CDKey(19)) + 11) Mod 10)
                Case 15
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(0)) * Int(Arr_CDKey(2)) + 3) Mod 10)
                Case 16
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(3)) * Int(Arr_CDKey(4)) + 19) Mod 10)
                Case 17
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(1)) * Int(Arr_CDKey(0)) + 6) Mod 10)
                Case 19
                    ' Letter slots compute Chr(((product + offset) Mod 26) + 65), which always
                    ' lands in A to Z; for example, 65*66+17 = 4307, 4307 Mod 26 = 17, and Chr(82)
                    ' is R.
                    Arr_SecureKey(i - 1) = Chr((((Int(Arr_TokenSerial(6)) * Int(Arr_CDKey(9)) + 17) Mod 26) + 65))
                Case 20
                    Arr_SecureKey(i - 1) = Chr((((Int(Arr_TokenSerial(0)) * Int(Arr_CDKey(7)) + 19) Mod 26) + 65))
                Case 21
                    Arr_SecureKey(i - 1) = Chr((((Int(Arr_TokenSerial(5)) * Int(Arr_CDKey(25)) + 15) Mod 26) + 65))
                Case 22
                    Arr_SecureKey(i - 1) = Chr((((Int(Arr_TokenSerial(7)) * Int(Arr_CDKey(10)) + 2) Mod 26) + 65))
                Case 23
                    Arr_SecureKey(i - 1) = Chr((((Int(Arr_TokenSerial(1)) * Int(Arr_CDKey(6)) + 22) Mod 26) + 65))
                Case 25
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(4)) * Int(Arr_CDKey(13)) + 12) Mod 10)
                Case 26
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(5)) * Int(Arr_CDKey(16)) + 3) Mod 10)
                Case 27
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(2)) * Int(Arr_CDKey(14)) + 17) Mod 10)
                Case 28
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(3)) * Int(Arr_CDKey(28)) + 23) Mod 10)
                Case 29
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(6)) * Int(Arr_CDKey(12)) + 9) Mod 10)
                Case 11
                    Arr_SecureKey(i - 1) = Chr((((Int(Arr_TokenSerial(7)) * Int(Arr_CDKey(22)) + 21) Mod 26) + 65))
                Case 10
                    Arr_SecureKey(i - 1) = Chr((((Int(Arr_TokenSerial(2)) * Int(Arr_CDKey(21)) + 18) Mod 26) + 65))
                Case 9
                    Arr_SecureKey(i - 1) = Chr((((Int(Arr_TokenSerial(3)) * Int(Arr_CDKey(18)) + 13) Mod 26) + 65))
                Case 8
                    Arr_SecureKey(i - 1) = Chr((((Int(Arr_TokenSerial(1)) * Int(Arr_CDKey(20)) + 7) Mod 26) + 65))
                Case 7
                    Arr_SecureKey(i - 1) = Chr((((Int(Arr_TokenSerial(0)) * Int(Arr_CDKey(1)) + 24) Mod 26) + 65))
                Case 5
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(5)) * Int(Arr_CDKey(26)) + 13) Mod 10)
                Case 4
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(0)) * Int(Arr_CDKey(15)) + 9) Mod 10)
                Case 3
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(4)) * Int(Arr_CDKey(8)) + 6) Mod 10)
                Case 2
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(6)) * Int(Arr_CDKey(27)) + 22) Mod 10)
                Case 1
                    Arr_SecureKey(i - 1) = ((Int(Arr_TokenSerial(7)) * Int(Arr_CDKey(24)) + 14) Mod 10)
            End Select
        Next
        Return GetStringFromStringArray(Arr_SecureKey)
    End Function

    ''' <summary>
    ''' Concatenates every item with &amp;, which turns the Integer digit slots into their text. An
    ''' item that fails to concatenate is skipped by the empty Catch, which shortens the result.
    ''' </summary>
    Private Function GetStringFromStringArray(ByVal ArrayName As ArrayList) As String
        Dim i As Integer
        Dim tmpStr As String
        tmpStr = ""
        For i = 0 To ArrayName.Count - 1
            Try
                tmpStr = tmpStr & ArrayName(i)
            Catch
            End Try
        Next
        Return tmpStr
    End Function
End Class
