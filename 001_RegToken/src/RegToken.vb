''' <summary>
''' Validates a registration by recomputing the expected activation key from a CD key and a
''' registration ID and comparing it with the entered key. The CD key and activation key are each
''' read as three five-character groups at positions 1, 7 and 13, so one separator between groups is
''' expected. The registration ID is normalised to 16 characters and cut into three groups. Each
''' group goes through getScramblekey, then generatingKey merges each registration group with its CD
''' group. Both scramble methods overwrite the RegKey and ActKey fields.
''' </summary>
Public Class RegToken

    ''' <summary>
    ''' Shared by every instance: getHScramble sets it to the registration ID on a match and to
    ''' empty on a mismatch, so the most recent check from any instance wins.
    ''' </summary>
    Public Shared CurrentTokenRegID As String = ""

    ''' <summary>
    ''' Hold the scrambled registration groups and the computed activation groups from the latest
    ''' call to ReadHScramble or getHScramble.
    ''' </summary>
    Private RegKey1 As String, RegKey2 As String, RegKey3 As String        'Reg key
    Private ActKey1 As String, ActKey2 As String, ActKey3 As String        'Act key

    ''' <summary>
    ''' Each CD group uses its own modulus and offset pair (5/5745, 7/730, 5/5), so identical text
    ''' in two groups scrambles differently. PKS supplies the activation groups that getHScramble
    ''' compares against.
    ''' </summary>
    Public Function RegKeyStatus(ByVal CDKS As String, ByVal PKS As String, ByVal RegstKey As String) As Boolean
        Dim cdkey1 As String, cdkey2 As String, cdkey3 As String               'CD Key
        Dim Prikey1 As String, Prikey2 As String, prikey3 As String           'private Key

        cdkey1 = (Microsoft.VisualBasic.Left(CDKS, 5))
        cdkey2 = (Mid(CDKS, 7, 5))
        cdkey3 = (Mid(CDKS, 13, 5))

        Prikey1 = (Left(PKS, 5))
        Prikey2 = (Mid(PKS, 7, 5))
        prikey3 = (Mid(PKS, 13, 5))
        Dim TKey1 As String, Tkey2 As String, TKey3 As String
        TKey1 = getScramblekey(cdkey1, 5, 5745)
        Tkey2 = getScramblekey(cdkey2, 7, 730)
        TKey3 = getScramblekey(cdkey3, 5, 5)

        Return getHScramble(TKey1, Tkey2, TKey3, RegstKey, Prikey1, Prikey2, prikey3)
    End Function


    ''' <summary>
    ''' Runs the same CD-key scrambling as RegKeyStatus but returns the computed activation key
    ''' instead of comparing it. The key is joined with dashes so its groups sit at positions 1, 7
    ''' and 13, the layout RegKeyStatus reads.
    ''' </summary>
    Private Function GetActKey1(ByVal CDKS As String, ByVal RegstKey As String) As String
        Dim cdkey1 As String, cdkey2 As String, cdkey3 As String               'CD Key

        cdkey1 = (Microsoft.VisualBasic.Left(CDKS, 5))
        cdkey2 = (Mid(CDKS, 7, 5))
        cdkey3 = (Mid(CDKS, 13, 5))

        Dim TKey1 As String, Tkey2 As String, TKey3 As String
        TKey1 = getScramblekey(cdkey1, 5, 5745)
        Tkey2 = getScramblekey(cdkey2, 7, 730)
        TKey3 = getScramblekey(cdkey3, 5, 5)

        Return ReadHScramble(TKey1, Tkey2, TKey3, RegstKey)
    End Function
    Private Function ReadHScramble(ByVal scdKey1 As String, ByVal scdKey2 As String, ByVal scdKey3 As String, ByVal RegstKey As String) As String
        Dim rStr1 As String, rStr2 As String, rStr3 As String
        Dim regstr As String
        Dim regstr1 As String, regstr2 As String, regstr3 As String

        Dim tregstr1 As String, tregstr2 As String, tregstr3 As String
        ' Only the first 15 of the 16 normalised characters reach the three Mid calls below.
        regstr = makeString16Charlong(RegstKey)

        regstr1 = Mid(regstr, 1, 5)
        regstr2 = Mid(regstr, 6, 5)
        regstr3 = Mid(regstr, 11, 5)

        ' With keyno 0, each digit becomes digit Mod 7, and any other character becomes 200 Mod
        ' its character code.
        tregstr1 = getScramblekey(regstr1, 7, 0)
        tregstr2 = getScramblekey(regstr2, 7, 0)
        tregstr3 = getScramblekey(regstr3, 7, 0)
        RegKey1 = tregstr1 : RegKey2 = tregstr2 : RegKey3 = tregstr3
        rStr1 = generatingKey(tregstr1, scdKey1)
        rStr2 = generatingKey(tregstr2, scdKey2)
        rStr3 = generatingKey(tregstr3, scdKey3)
        ActKey1 = rStr1 : ActKey2 = rStr2 : ActKey3 = rStr3
        Return ActKey1 & "-" & ActKey2 & "-" & ActKey3
    End Function

    Private Function getHScramble(ByVal scdKey1 As String, ByVal scdKey2 As String, ByVal scdKey3 As String, ByVal RegstKey As String, ByVal ACTstr1 As String, ByVal ACTstr2 As String, ByVal ACTstr3 As String) As Boolean
        Dim rStr1 As String, rStr2 As String, rStr3 As String
        Dim regstr As String
        Dim regstr1 As String, regstr2 As String, regstr3 As String

        Dim tregstr1 As String, tregstr2 As String, tregstr3 As String
        regstr = makeString16Charlong(RegstKey)

        regstr1 = Mid(regstr, 1, 5)
        regstr2 = Mid(regstr, 6, 5)
        regstr3 = Mid(regstr, 11, 5)

        tregstr1 = getScramblekey(regstr1, 7, 0)
        tregstr2 = getScramblekey(regstr2, 7, 0)
        tregstr3 = getScramblekey(regstr3, 7, 0)
        RegKey1 = tregstr1 : RegKey2 = tregstr2 : RegKey3 = tregstr3
        rStr1 = generatingKey(tregstr1, scdKey1)
        rStr2 = generatingKey(tregstr2, scdKey2)
        rStr3 = generatingKey(tregstr3, scdKey3)
        ActKey1 = rStr1 : ActKey2 = rStr2 : ActKey3 = rStr3
        ' VB And does not short-circuit, so all three groups are compared before the result and
        ' CurrentTokenRegID are decided.
        If ActKey1 = ACTstr1 And ActKey2 = ACTstr2 And ActKey3 = ACTstr3 Then
            CurrentTokenRegID = RegstKey
            Return True
        Else
            CurrentTokenRegID = ""
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds a digit string one character at a time. A non-digit appends (200 Mod code) + keyno,
    ''' and a digit appends (digit Mod ModValue) + keyno. Only a digit step trims to the last five
    ''' characters. Example: "33" with ModValue 5 and keyno 5745 gives "5748", then "57485748",
    ''' which is trimmed to "85748".
    ''' </summary>
    Private Function getScramblekey(ByVal strKeyvalue As String, ByVal ModValue As Integer, ByVal keyno As Integer) As String
        Dim sStr As String
        Dim tmpStr As String = "", i As Integer
        For i = 1 To Len(strKeyvalue)
            If IsNumeric(Mid(strKeyvalue, i, 1)) = False Then
                tmpStr = tmpStr & (200 Mod Asc(Mid(strKeyvalue, i, 1)) + keyno)
            Else
                tmpStr = tmpStr & (Val(Mid(strKeyvalue, i, 1)) Mod ModValue) + keyno
                tmpStr = IIf(Len(tmpStr) > 5, Right(tmpStr, 5), tmpStr)
            End If
        Next
        sStr = tmpStr
        Return sStr
    End Function
    ''' <summary>
    ''' Shorter input is padded with the leading characters of dValue. Longer input is cut to its
    ''' first 16 characters.
    ''' </summary>
    Private Function makeString16Charlong(ByVal strValue1 As String) As String
        Dim dValue As String = "3713043789101130"
        If Len(strValue1) < 16 Then
            Return strValue1 & Left(dValue, 16 - Len(strValue1))
        Else
            Return Left(strValue1, 16)
        End If
    End Function
    ''' <summary>
    ''' Pairs character k of str1 with character 6-k of str2, reversing str2 across the five
    ''' positions. The output length varies, because each pair can yield a letter or a multi-digit
    ''' number.
    ''' </summary>
    Private Function generatingKey(ByVal str1 As String, ByVal str2 As String) As String
        Dim i As Integer
        Dim gcdKey1 As String, gcdKey2 As String, gcdKey3 As String, gcdKey4 As String, gcdKey5 As String
        Dim alphaStr As String = ""
        Dim sTr3 As String = ""
        For i = 0 To Len(str2) - 1
            alphaStr = alphaStr & getNumberToAlpha(Mid(str2, i + 1, 1))
        Next
        sTr3 = str1
        gcdKey1 = getFirstGeneratedKey(Mid(str1, 1, 1), Mid(str2, 5, 1), 1)
        gcdKey2 = getFirstGeneratedKey(Mid(str1, 2, 1), Mid(str2, 4, 1), 2)
        gcdKey3 = getFirstGeneratedKey(Mid(str1, 3, 1), Mid(str2, 3, 1), 3)
        gcdKey4 = getFirstGeneratedKey(Mid(str1, 4, 1), Mid(str2, 2, 1), 4)
        gcdKey5 = getFirstGeneratedKey(Mid(str1, 5, 1), Mid(str2, 1, 1), 5)

        Return gcdKey1 & gcdKey2 & gcdKey3 & gcdKey4 & gcdKey5
    End Function
    Private Function getFirstGeneratedKey(ByVal str1 As String, ByVal str2 As String, Optional ByVal i As Integer = 0) As String
        Dim istr As String = "", pStr As String
        Dim n As String = ""

        ' Two letters add their codes minus 65, for example "B" and "C" give 66+67-65=68, which is
        ' "D".
        If IsNumeric(str1) = False And IsNumeric(str2) = False Then 'Character+Character
            istr = Chr(Asc(str1) + Asc(str2) - 65)
        ElseIf IsNumeric(str1) And IsNumeric(str2) Then '@Special
            istr = Val(str1) + Val(str2)
            If Trim(Len(istr)) = 2 Then
                istr = Val(Mid(n, 1, 1)) + Val(Mid(n, 2, 1))
            End If
        ElseIf IsNumeric(str1) And IsNumeric(str2) = False Then
            ' A digit with a non-digit scrambles the non-digit, for example "A" gives (200 Mod
            ' 65)+4 = 9.
            istr = getScramblekey(str2, 13, 4)
        ElseIf IsNumeric(str1) = False And IsNumeric(str2) Then
            ' A letter with a digit uses the truncated quotient, for example "A" with "3" gives
            ' Int(195/90) = 2.
            istr = Int((Val(str2) * Asc(str1)) / 90)
        End If

        ' Only the first and fifth positions turn a numeric result into a letter, as Chr(69 +
        ' value), so 2 becomes "G".
        If i = 1 Or i = 5 Then
            If IsNumeric(istr) Then
                pStr = Chr(69 + Val(istr))
            Else
                pStr = istr
            End If
        Else
            pStr = istr
        End If
        Return pStr
    End Function
    ''' <summary>
    ''' Maps a single digit to a letter, and any other input yields an empty string.
    ''' </summary>
    Private Function getNumberToAlpha(ByVal str As String) As String
        Dim s As String
        Select Case UCase(str)
            Case "0"
                s = "S"
            Case "1"
                s = "A"
            Case "2"
                s = "L"
            Case "3"
                s = "A"
            Case "4"
                s = "R"
            Case "5"
                s = "Y"
            Case "6"
                s = "Q"
            Case "7"
                s = "A"
            Case "8"
                s = "R"
            Case "9"
                s = "T"
            Case Else
                s = ""
        End Select
        Return s
    End Function
End Class
