' Collects shared string, number, date, XML, colour and card-swipe helpers for the rest of the
' program. Many of them re-create classic Visual Basic runtime functions such as Mid, InStr, Left,
' Val and DateAdd, with one-based positions, on top of .NET string methods. The XML helpers work
' on raw text rather than a parsed document. getSingleTagXml finds the first open and close tag by
' position, and getListFromXml, getXmlTextToTimeSectionArrayList, getSqlSettingInfo and the
' cooking-style checks all build on it. The card helpers look for track markers in swiped text and
' cut out the track between them. Many methods catch their own exceptions and return an empty or
' default value instead of throwing.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Drawing

''' <summary>
''' Every method except Int is Shared. Inside the class, calls such as Mid, InStr, Format and
''' IsNumeric resolve to these members rather than to the Visual Basic runtime functions of the same
''' name.
''' </summary>
Public Class posCommonApi

    ''' <summary>
    ''' Keeps only the digits, then inserts a dash after the third and after the sixth digit, so
    ''' "(555) 123 4567" becomes "555-123-4567". The second Insert uses index 7 because the first
    ''' dash has already shifted the text by one. With 3 to 5 digits the second Insert throws and is
    ''' caught, leaving "555-12". With fewer than 3 digits the first Insert throws, leaving bare
    ''' digits.
    ''' </summary>
    Public Shared Function getPhoneFormat(initPhone As String) As String
        Dim myResult As String = ""
        Try
            For Each item As Char In initPhone
                If IsNumeric(item) Then myResult = myResult & item
            Next

            Try
                myResult = myResult.Insert(3, "-")

                myResult = myResult.Insert(7, "-")
            Catch ex As Exception

            End Try

            Dim myLen As Integer = myResult.Length

        Catch ex As Exception

        End Try

        Return myResult
    End Function


    ''' <summary>
    ''' Rounds the ratio to two places before multiplying, so the result is a whole percentage. For
    ''' example, price 40 and discount 10 give 0.25, which gives 25.
    ''' </summary>
    Public Shared Function getPercentage(initPrice As Double, discountAmt As Double) As Double
        Dim myResult As Double = 0

        Try
            myResult = myMathRound(discountAmt / initPrice, 2) * 100
        Catch ex As Exception
            myResult = 0
        End Try


        Return myResult
    End Function

    ''' <summary>
    ''' Strips the same characters that isSwapCard and the track readers treat as card markers.
    ''' </summary>
    Public Shared Function filterSymbol(initString As String) As String
        initString = initString.Replace("%", "")
        initString = initString.Replace("?", "")
        initString = initString.Replace(";", "")

        Return initString
    End Function
    ''' <summary>
    ''' The first assignment is a Double fallback. The Decimal path then judges midpoints on the
    ''' decimal value: 2.675 is stored as 2.67499… in a Double and would round to 2.67, but CDec
    ''' gives 2.675, which rounds to 2.68. NaN, infinities or values outside the Decimal range make
    ''' CDec throw, which keeps the Double result.
    ''' </summary>
    Public Shared Function myMathRound(initAmount As Double, initDigits As Integer) As Double
        myMathRound = Math.Round(initAmount, initDigits, MidpointRounding.AwayFromZero)

        Try
            myMathRound = CDbl(Math.Round(CDec(initAmount), initDigits, MidpointRounding.AwayFromZero))
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Replaces the text between the first open and close tag of initFieldName, or appends a whole
    ''' new element when either tag is missing. For example, "&lt;a&gt;1&lt;/a&gt;" with element "2"
    ''' becomes "&lt;a&gt;2&lt;/a&gt;". A CRLF is added in both cases when the flag is set, so
    ''' repeated updates keep adding line ends. Returns False only when an exception occurs, such as
    ''' initXML being Nothing.
    ''' </summary>
    Public Shared Function updateAndAddFieldForXml(ByRef initXML As String, initFieldName As String, initElement As String, Optional initAddNewLineAtEnd As Boolean = True) As Boolean
        Dim myResult As Boolean = False
        Dim myTempXML As String = ""
        Try
            Dim myStartPosition As Integer = initXML.IndexOf("<" & initFieldName & ">")
            Dim myStopPosition As Integer = initXML.IndexOf("</" & initFieldName & ">")

            If myStartPosition = -1 Or myStopPosition = -1 Then
                myTempXML = initXML & "<" & initFieldName & ">" & initElement & "</" & initFieldName & ">"
            Else
                ' Moves the start past the open tag so the Substring keeps the tag and only the
                ' old content is dropped.
                myStartPosition += ("<" & initFieldName & ">").ToString.Length
                myTempXML = initXML.Substring(0, myStartPosition) & initElement & initXML.Substring(myStopPosition, initXML.Length - myStopPosition)
            End If

            If initAddNewLineAtEnd Then
                initXML = myTempXML & vbCrLf
            Else
                initXML = myTempXML

            End If
            myResult = True
        Catch ex As Exception
            myResult = False
        End Try

        Return myResult
    End Function
    ''' <summary>
    ''' Serializes into memory, rewinds the stream, loads it into an XmlDocument and returns its
    ''' markup as one unformatted string. Any serializer or load failure yields an empty string.
    ''' </summary>
    Public Shared Function SerializeAnObject(obj) As String
        Dim memoryStream As New MemoryStream
        Try
            Dim xmlDocument As New XmlDocument()
            Dim xmlSerializer As New XmlSerializer(obj.GetType())
            xmlSerializer.Serialize(memoryStream, obj)
            ' Load reads from the current position, which is at the end right after Serialize.
            memoryStream.Position = 0
            xmlDocument.Load(memoryStream)
            Return xmlDocument.InnerXml
        Catch
            Return ""
        Finally
            memoryStream.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' myObject only supplies the target type; its contents are not read. Malformed XML, or a root
    ''' element that does not match that type, makes Deserialize throw, and the method returns
    ''' Nothing. DTDs are refused by the reader.
    ''' </summary>
    Public Shared Function deSerializeAnObject(xmlOfAnObject As String, myObject As Object)
        Dim anObject As New Object
        Dim stringReader As New StringReader(xmlOfAnObject)
        Dim reader As XmlReader = New XmlTextReader(stringReader) With {.DtdProcessing = DtdProcessing.Prohibit}
        Try
            Dim serializer As New XmlSerializer(myObject.GetType())
            Return serializer.Deserialize(reader)
        Catch
            Return Nothing
        Finally
            stringReader.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Uses the class's one-based InStr and Mid. For "&lt;a&gt;xy&lt;/a&gt;" and tag "a", myLen is
    ''' 3, the open tag is at 1 and the close tag at 6, so Mid starts at 4 with length 6−3−1 = 2 and
    ''' returns "xy". If the close tag is missing, InStr gives 0, the length turns negative,
    ''' Substring throws, and the catch returns "".
    ''' </summary>
    Public Shared Function getSingleTagXml(initXML As String, initTagName As String) As String
        Dim myResult As String
        Dim myLen As Integer = initTagName.Length + 2
        If initXML.Contains(initTagName) Then
            Try
                myResult = Mid(initXML, InStr(initXML, "<" & initTagName & ">") + (myLen), InStr(initXML, "</" & initTagName & ">") - myLen - InStr(initXML, "<" & initTagName & ">"))
            Catch ex As Exception
                myResult = ""

            End Try
        Else
            myResult = ""
        End If
        Return myResult
    End Function

    ''' <summary>
    ''' Removes every percent sign and leaves the rest of the text as it is.
    ''' </summary>
    Public Shared Function getPercentageOff(initString As String) As String
        Return initString.Replace("%", "")
    End Function

    ''' <summary>
    ''' Pads a menu number to six characters by inserting zeros before its first digit, so "12"
    ''' becomes "000012" and "A12" becomes "A00012". A trailing non-digit is removed before padding
    ''' and appended afterwards as the text of the AscW code assigned to myChar. Inputs that are
    ''' empty, six or more characters long, or have no digit are returned without padding.
    ''' </summary>
    Public Shared Function getMenuNoInFormat(initMenuNo As String) As String
        Dim myMenuLenth As Integer = 6
        Try
            Dim myChar As String = ""
            If initMenuNo.Length > 0 And initMenuNo.Length < myMenuLenth Then
                myChar = initMenuNo(initMenuNo.Length - 1)
                If IsNumeric(myChar) = False Then
                    Try
                        myChar = AscW(myChar)
                    Catch ex As Exception

                    End Try
                    initMenuNo = initMenuNo.Substring(0, initMenuNo.Length - 1)
                Else
                    myChar = ""
                End If
                For i As Integer = 0 To initMenuNo.Length - 1
                    If IsNumeric(initMenuNo(i)) Then
                        ' The padding count uses the length after any suffix was removed, so the
                        ' padded part always comes to six characters.
                        initMenuNo = initMenuNo.Insert(i, strDup(myMenuLenth - initMenuNo.Length, "0"))
                        Exit For
                    End If
                Next

                If myChar <> "" Then
                    initMenuNo = initMenuNo & myChar
                End If

            End If
        Catch ex As Exception
            Return initMenuNo
        End Try


        Return initMenuNo
    End Function


    ''' <summary>
    ''' Double.TryParse under the current culture accepts signs, decimals, thousands separators,
    ''' exponents and surrounding spaces, so "1,000" is numeric in many cultures. Empty text and
    ''' Nothing are not numeric.
    ''' </summary>
    Public Shared Function IsNumeric(initString As String) As Boolean
        Dim textInt As Double = 0
        Dim myResult As Boolean = False
        Dim myIsInt As Boolean = Double.TryParse(initString, textInt)
        If myIsInt Then
            myResult = True
        End If
        Return myResult
    End Function


    ''' <summary>
    ''' Reads back the output of getXmlTextFromList. After each block it cuts off the content length
    ''' plus 27, which is 13 characters for "&lt;timeSection&gt;" plus 14 for
    ''' "&lt;/timeSection&gt;". Blocks must therefore sit back to back from the start of the text.
    ''' Any conversion failure, including the one caused by trailing text that is not a block, ends
    ''' the loop and returns the items read so far.
    ''' </summary>
    Public Shared Function getXmlTextToTimeSectionArrayList(initText As String) As List(Of timeSection)
        Dim myDataLine As String = initText
        Dim myData As String = "'"
        Dim myList As New List(Of timeSection)
        Dim myItem As New timeSection
        Try
            Do Until myDataLine = ""
                myData = getSingleTagXml(myDataLine, "timeSection")
                ' A new object per block is needed; reusing one instance would make every list
                ' entry the same reference.
                myItem = New timeSection
                myItem.vDayOfWeek = CInt(getSingleTagXml(myData, "dayOfWeek"))
                myItem.vEnable = CBool(getSingleTagXml(myData, "enable"))
                myItem.vStartTime = CDate(getSingleTagXml(myData, "startTime"))
                myItem.vStopTime = CDate(getSingleTagXml(myData, "stopTime"))
                myList.Add(myItem)
                myDataLine = myDataLine.Substring(myData.Length + 27)
            Loop
        Catch ex As Exception

        End Try

        Return myList
    End Function

    ''' <summary>
    ''' Each element must be a timeSection, or the typed For Each throws InvalidCastException. Times
    ''' are written in the current culture's short time form, which CDate reads back in the same
    ''' culture. The tag order here does not matter to the reader, because getSingleTagXml looks
    ''' tags up by name.
    ''' </summary>
    Public Shared Function getXmlTextFromList(initTimeSectionArrayList As ArrayList) As String
        Dim myResult As String = ""
        For Each item As timeSection In initTimeSectionArrayList
            myResult &= "<timeSection>"
            myResult &= getXmlTagFormat("dayOfWeek", item.vDayOfWeek)
            myResult &= getXmlTagFormat("startTime", FormatDateTime(item.vStartTime, posCommonApi.DateFormat.ShortTime))
            myResult &= getXmlTagFormat("stopTime", FormatDateTime(item.vStopTime, posCommonApi.DateFormat.ShortTime))
            myResult &= getXmlTagFormat("enable", item.vEnable)
            myResult &= "</timeSection>"
        Next
        Return myResult
    End Function

    ''' <summary>
    ''' The value is inserted exactly as given, and getSingleTagXml returns it the same way.
    ''' </summary>
    Public Shared Function getXmlTagFormat(initTagName As String, initValue As String) As String
        Return "<" & initTagName & ">" & initValue & "</" & initTagName & ">"
    End Function

    ''' <summary>
    ''' When the specific-action feature is off, every action is allowed. Otherwise the action
    ''' number itself is used as a tag name inside the CookingStyleOption block. For example, action
    ''' 2 looks up "&lt;2&gt;…&lt;/2&gt;". The text found is converted to Boolean, and an empty or
    ''' non-Boolean value throws and gives False.
    ''' </summary>
    Public Shared Function isAllowToAddCookingStyleActionList(initString As String, initCookingStyleAction As Integer) As Boolean
        Dim myCookingStyleOption As String = ""
        Dim myResult As Boolean = False
        If isEnableUseSpecificCookingStyleAction(initString) = True Then
            myCookingStyleOption = getSingleTagXml(initString, "CookingStyleOption")
            Try
                myResult = getSingleTagXml(myCookingStyleOption, initCookingStyleAction)
            Catch ex As Exception
                myResult = False
            End Try
            Return myResult
        Else
            Return True

        End If
    End Function

    ''' <summary>
    ''' A missing or empty tag means disabled. CBool accepts "True", "False" and numeric text such
    ''' as "1", and anything else throws and leaves False.
    ''' </summary>
    Public Shared Function isEnableUseSpecificCookingStyleAction(initString As String) As Boolean
        Dim myResult As Boolean = False
        Dim myTempString As String = ""
        Try
            myTempString = getSingleTagXml(initString, "enableUseSpecificCookingStyleAction")
            If myTempString = "" Then
                myResult = False
            Else
                myResult = CBool(myTempString)
            End If

        Catch ex As Exception

        End Try
        Return myResult
    End Function
    ''' <summary>
    ''' Joins the terminal number, the digits getOnlyNumeric keeps, the shared counter, a random
    ''' number from 1 to 9998 and a suffix of at most two characters, then adds the optional prefix.
    ''' The loop draws a new random part until the whole ID is shorter than 30 characters. For
    ''' example, suffix "abc" is cut to "ab".
    ''' </summary>
    Public Shared Function buildNewID(Optional initID As String = "x", Optional initPrefix As String = "") As String

        Dim myRandom As New Random
        Dim myID As String
        If initID.Length > 2 Then
            initID = initID.Substring(0, 2)
        End If

        ' IDCount is shared across calls and is advanced before each ID, wrapping to 0 after 999.
        IDCount = IDCount + 1

        If IDCount > 999 Then
            IDCount = 0

        End If
        Do
            myID = rstTerminalInfo.vTerminalNo.ToString & getOnlyNumeric(Format(Date.Now, "yyyyMMddhhmmsss")) & IDCount & myRandom.Next(1, 9999) & initID
            If initPrefix <> "" Then
                myID = initPrefix & myID
            End If
        Loop Until myID.Length < 30

        Return myID

    End Function

    ''' <summary>
    ''' Empty text or Nothing gives 0. A dash anywhere but the first position cuts the text there,
    ''' so "12-34" gives 12, while "-5" stays −5. Only when there is no such dash does a percent
    ''' sign cut the text, so "15%" gives 15. Text that still fails TryParse gives 0.
    ''' </summary>
    Public Shared Function Val(initString As String) As Double
        Dim myResult As Double = 0

        If String.IsNullOrEmpty(initString) Then
            initString = "0"
        ElseIf initString.Contains("-") And initString.IndexOf("-") <> 0 Then
            initString = initString.Substring(0, initString.IndexOf("-"))
        ElseIf initString.Contains("%") Then
            initString = initString.Substring(0, initString.IndexOf("%"))
        End If

        Double.TryParse(initString, myResult)
        Return myResult
    End Function
    ''' <summary>
    ''' The string argument is narrowed to its first character for PadRight, so strDup(3, "0") gives
    ''' "000". The count includes the text itself, so a count no larger than its length returns it
    ''' unchanged.
    ''' </summary>
    Public Shared Function strDup(initMaxNumber As Integer, initString As String) As String
        Return initString.PadRight(initMaxNumber, initString)
    End Function


    ''' <summary>
    ''' Uses the current culture's currency symbol, grouping and decimals.
    ''' </summary>
    Public Shared Function FormatCurrency(initDouble As Double) As String
        Return String.Format("{0:C}", initDouble)
    End Function

    ''' <summary>
    ''' Maps each named format to a .NET standard specifier (G, D, d, T, t) under the current
    ''' culture. Any other enum value keeps the plain ToString result.
    ''' </summary>
    Public Shared Function FormatDateTime(Expression As Date, Optional NamedFormat As DateFormat = DateFormat.GeneralDate) As String
        Dim myDate As Date = Expression
        Dim myResult As String = Expression.ToString
        Select Case NamedFormat
            Case DateFormat.GeneralDate
                myResult = String.Format("{0:G}", myDate)
            Case DateFormat.LongDate
                myResult = String.Format("{0:D}", myDate)
            Case DateFormat.ShortDate
                myResult = String.Format("{0:d}", myDate)
            Case DateFormat.LongTime
                myResult = String.Format("{0:T}", myDate)
            Case DateFormat.ShortTime
                myResult = String.Format("{0:t}", myDate)
        End Select
        Return myResult
    End Function

    ''' <summary>
    ''' initFormat is a composite format string, so arg0 appears in the output only where the format
    ''' contains {0}.
    ''' </summary>
    Public Shared Function Format(initFormat As String, arg0 As Object) As String
        Return String.Format(initFormat, arg0)
    End Function


    ''' <summary>
    ''' Subtracts date1 from date2 and rounds half away from zero instead of truncating. For
    ''' example, 10:00:00 to 10:01:40 is 100 seconds, and Minute gives 1.67 rounded to 2. Any other
    ''' interval returns 0.
    ''' </summary>
    Public Shared Function DateDiff(initType As DateInterval, date1 As Date, date2 As Date) As Double
        Dim myResult As Double = 0
        Select Case initType
            Case DateInterval.Second
                myResult = myMathRound(date2.Subtract(date1).TotalSeconds, 0)
            Case DateInterval.Minute
                myResult = myMathRound(date2.Subtract(date1).TotalMinutes, 0)
            Case DateInterval.Hour
                myResult = myMathRound(date2.Subtract(date1).TotalHours, 0)
            Case DateInterval.Year

            Case DateInterval.Month

        End Select
        Return myResult
    End Function

    ''' <summary>
    ''' Intervals not listed here return initDate unchanged. AddMonths clamps the day, so January 31
    ''' plus one month lands on the last day of February.
    ''' </summary>
    Public Shared Function DateAdd(initType As DateInterval, initValue As Integer, initDate As Date) As Date
        Dim myResult As Date = initDate
        Select Case initType
            Case DateInterval.Year
                myResult = initDate.AddYears(initValue)
            Case DateInterval.Month
                myResult = initDate.AddMonths(initValue)
            Case DateInterval.Day
                myResult = initDate.AddDays(initValue)
            Case DateInterval.Hour
                myResult = initDate.AddHours(initValue)
            Case DateInterval.Minute
                myResult = initDate.AddMinutes(initValue)
            Case DateInterval.Second
                myResult = initDate.AddSeconds(initValue)
        End Select

        Return myResult
    End Function

    ''' <summary>
    ''' Overload chosen when the third argument is a Char. It replaces the character at the
    ''' one-based index instead of extracting text. An index outside 1 to Length throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Shared Function Mid(input As String, index As Integer, newChar As Char) As String
        If input Is Nothing Then
            Throw New ArgumentNullException(NameOf(input))
        End If

        Dim chars = input.ToCharArray()
        chars(index - 1) = newChar
        Return New String(chars)
    End Function

    ''' <summary>
    ''' a is one-based and b is a length. If a−1+b runs past the end, Substring throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function Mid(s As String, a As Integer, b As Integer) As String

        'Just call the substring function in one line
        Return s.Substring(a - 1, b)


    End Function

    ''' <summary>
    ''' Handles non-String arguments, since a String argument binds to the String overload above.
    ''' Nothing and dates are not numeric. The listed numeric types and Boolean are numeric without
    ''' parsing. Every other type, such as Byte or Char, is judged by whether its ToString text
    ''' parses as a Double.
    ''' </summary>
    Public Shared Function IsNumeric(ByVal Expression As Object) As Boolean
        If Expression Is Nothing OrElse TypeOf Expression Is DateTime Then
            Return False
        End If

        If TypeOf Expression Is Int16 OrElse
            TypeOf Expression Is Int32 OrElse
            TypeOf Expression Is Int64 OrElse
            TypeOf Expression Is [Decimal] OrElse
            TypeOf Expression Is [Single] OrElse
            TypeOf Expression Is [Double] OrElse
            TypeOf Expression Is Boolean Then
            Return True
        End If

        Try
            If Expression.GetType() Is GetType(String) Then
                Double.Parse(TryCast(Expression, [String]))
            Else
                Double.Parse(Expression.ToString())
            End If
            Return True
        Catch
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Parses under the current culture, so the same text can pass on one machine and fail on
    ''' another.
    ''' </summary>
    Public Shared Function isDate(initDate As String) As Boolean
        Try
            Date.Parse(initDate)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns a one-based position, or 0 when v is absent. getSingleTagXml relies on this for its
    ''' offset arithmetic.
    ''' </summary>
    Public Shared Function InStr(initXML As String, v As String) As Integer
        Return (initXML.IndexOf(v) + 1)
    End Function

    ''' <summary>
    ''' Same convention as InStr, but for the last occurrence.
    ''' </summary>
    Public Shared Function InStrRev(StringCheck As String, StringMatch As String) As Integer
        Return (StringCheck.LastIndexOf(StringMatch) + 1)

    End Function

    Public Shared Function Trim(initString As String) As String
        Return initString.Trim()
    End Function

    ''' <summary>
    ''' A length larger than the text throws, because Substring does not clamp.
    ''' </summary>
    Public Shared Function Left(param As String, length As Integer) As String
        'we start at 0 because we want to get the character from the left
        Return param.Substring(0, length)
    End Function

    ''' <summary>
    ''' A length larger than the text makes the start negative and throws.
    ''' </summary>
    Public Shared Function Right(param As String, length As Integer) As String
        'start at the index based on the lenght of the sting minus
        'the specified lenght and assign it a variable
        Return param.Substring(param.Length - length, length)
    End Function

    Public Shared Function Replace(initString As String, initOldString As String, initNewString As String) As String
        Return initString.Replace(initOldString, initNewString)
    End Function

    ''' <summary>
    ''' Nothing makes .Length throw NullReferenceException.
    ''' </summary>
    Public Shared Function Len(initString As String) As Integer
        Return initString.Length

    End Function

    ''' <summary>
    ''' Encodes the single character with code page 1252 and returns its byte. Characters that code
    ''' page lacks come out as the replacement byte for "?".
    ''' </summary>
    Public Shared Function Asc(ByVal p_strChar As String) As Integer
        If p_strChar.Length = 0 OrElse p_strChar.Length > 1 Then
            Throw New ArgumentOutOfRangeException("p_strChar", p_strChar, "Must be a single character.")
        End If
        Dim objCharArr() As Char = {Convert.ToChar(p_strChar)}
        Return Encoding.GetEncoding(1252).GetBytes(objCharArr)(0)
    End Function
    ''' <summary>
    ''' Accepts 0 through 255 and decodes that one byte with code page 1252.
    ''' </summary>
    Public Shared Function Chr(ByVal p_intByte As Integer) As String
        If p_intByte < 0 OrElse p_intByte > 255 Then
            Throw New ArgumentOutOfRangeException("p_intByte", p_intByte, "Must be between 1 and 255.")
        End If
        Dim objByteArr() As Byte = {p_intByte}
        Return Encoding.GetEncoding(1252).GetString(objByteArr)
    End Function


    ''' <summary>
    ''' Unlike the other helpers, this one needs a posCommonApi instance. CInt rounds to the nearest
    ''' whole number and sends halves to the even one, so 2.5 gives 2, 3.5 gives 4 and 2.7 gives 3.
    ''' Values outside the Integer range throw OverflowException.
    ''' </summary>
    Public Function Int(initValue As Double) As Double
        Int = CInt(initValue)
    End Function

    ''' <summary>
    ''' Uses the current culture, so 1.5 can come out as "1.5" or "1,5".
    ''' </summary>
    Public Shared Function Str(initValue As Double) As String
        Str = initValue.ToString

    End Function

    ''' <summary>
    ''' Copies data between two types by writing the first as XML and reading that XML as the second
    ''' argument's type. It works only when the root element and member names line up. Any failure
    ''' on either side ends as Nothing.
    ''' </summary>
    Public Shared Function convertDataTypeBySerialize(initOriginalDataType, initNewDataType)
        Dim myOldXml As String = SerializeAnObject(initOriginalDataType)
        Return deSerializeAnObject(myOldXml, initNewDataType)

    End Function

    ''' <summary>
    ''' Keeps each character that IsNumeric accepts on its own, so "(555) 123-4567" gives
    ''' "5551234567".
    ''' </summary>
    Public Shared Function getOnlyNumeric(initText As String) As String
        Dim myResult As String = ""
        For Each item As Char In initText
            If IsNumeric(item) Then myResult = myResult & item
        Next
        Return myResult
    End Function

    ''' <summary>
    ''' Returns this machine's local clock.
    ''' </summary>
    Public Shared Function getServerTime() As Date
        Return Date.Now
    End Function

    ''' <summary>
    ''' Any one of the four track marker characters is enough to treat the text as a card swipe.
    ''' </summary>
    Public Shared Function isSwapCard(initString As String) As Boolean
        Dim myResult As Boolean = False

        If initString.Contains("^") Or initString.Contains(";") Or initString.Contains("?") Or initString.Contains("%") Then
            myResult = True
        End If

        Return myResult
    End Function

    ''' <summary>
    ''' Without both markers it falls through and returns the default, False.
    ''' </summary>
    Public Shared Function isContainTrack1(initString As String) As Boolean
        If initString.Contains("%") And initString.Contains("?") Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Without both markers it falls through and returns the default, False.
    ''' </summary>
    Public Shared Function isContainTrack2(initString As String) As Boolean
        If initString.Contains(";") And initString.Contains("?") Then
            Return True
        End If
    End Function


    ''' <summary>
    ''' Takes the text between the first ";" and the next "?" after it, so ";1234=5678?" gives
    ''' "1234=5678". Results of two characters or fewer are treated as empty.
    ''' </summary>
    Public Shared Function getTrack2ForCard(initString As String) As String
        Dim myStartPositionChr As Integer = -1
        Dim myStopPositionChr As Integer = -1
        Dim myResult As String = ""
        'track2
        myStartPositionChr = initString.IndexOf(";")
        ' When ";" is missing, the search starts at 0, but the check on the next line still
        ' rejects the pair.
        myStopPositionChr = initString.IndexOf("?", myStartPositionChr + 1)
        If myStartPositionChr > -1 And myStopPositionChr > -1 Then
            myResult = initString.Substring(myStartPositionChr + 1, myStopPositionChr - myStartPositionChr - 1)

        Else
            myResult = ""
            Return myResult
        End If
        If myResult.Length <= 2 Then
            myResult = ""
        End If

        Return myResult
    End Function

    ''' <summary>
    ''' Same rules as getTrack2ForCard, with "%" as the start marker, so "%ABC^DEF?" gives
    ''' "ABC^DEF".
    ''' </summary>
    Public Shared Function getTrack1ForCard(initString As String) As String
        Dim myStartPositionChr As Integer = -1
        Dim myStopPositionChr As Integer = -1
        Dim myResult As String = ""

        'track1
        myStartPositionChr = initString.IndexOf("%")
        myStopPositionChr = initString.IndexOf("?", myStartPositionChr + 1)
        If myStartPositionChr > -1 And myStopPositionChr > -1 Then
            myResult = initString.Substring(myStartPositionChr + 1, myStopPositionChr - myStartPositionChr - 1)
        Else
            myResult = ""
            Return myResult
        End If
        If myResult.Length <= 2 Then
            myResult = ""
        End If

        Return myResult
    End Function

    ''' <summary>
    ''' Replaces "/", "'" and "*" with underscores. Nothing throws inside the Try and is returned as
    ''' Nothing.
    ''' </summary>
    Public Shared Function getFileNameFormat(initFileName As String) As String
        Dim myResult As String = initFileName
        Try
            myResult = initFileName.Replace("/", "_").Replace("'", "_").Replace("*", "_")
        Catch ex As Exception

        End Try

        Return myResult

    End Function

    ''' <summary>
    ''' Non-ASCII characters become "?" before encoding, so they do not survive a round trip. For
    ''' example, "Hi" becomes "SGk=".
    ''' </summary>
    Public Shared Function get64EncodeString(initString As String) As String
        Dim asciiBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(initString)

        Return Convert.ToBase64String(asciiBytes)
    End Function

    ''' <summary>
    ''' Text that is not valid Base64 throws FormatException.
    ''' </summary>
    Public Shared Function get64DecodeString(initString As String) As String
        Return System.Text.Encoding.ASCII.GetString(Convert.FromBase64String(initString))
    End Function

    ''' <summary>
    ''' Empty text, and Nothing, which compares equal to "" in Visual Basic, is sent as the word
    ''' Null so the encoded parameter is never empty. getWebApiParamDecodeString maps it back, which
    ''' means a real value of "Null" also comes back as "".
    ''' </summary>
    Public Shared Function getWebApiParamEncodeString(initString As String) As String
        Dim myResult As String = initString
        If initString = "" Then
            initString = "Null"
        End If
        myResult = get64EncodeString(initString)

        Return myResult
    End Function

    Public Shared Function getWebApiParamDecodeString(initString As String) As String
        Dim myResult As String = get64DecodeString(initString)
        If myResult = "Null" Then
            myResult = ""
        End If

        Return myResult
    End Function
    Public Shared Function isValidEmailAddress(initEmailAddress As String) As Boolean
        Dim myResult As Boolean = False
        Dim strRegex As String = "^([0-9a-zA-Z]([-\.\w]*[0-9a-zA-Z])*@([0-9a-zA-Z][-\w]*[0-9a-zA-Z]\.)+[a-zA-Z]{2,9})$"
        If Regex.IsMatch(initEmailAddress, strRegex) Then


            myResult = True
        Else
            myResult = False

        End If

        Return myResult
    End Function

    ''' <summary>
    ''' Expects "MM/YY" with two characters on each side and rebuilds it as "20YY/MM/1" for isDate.
    ''' So "12/25" passes and "13/25" fails. Whether the date is in the past is not checked.
    ''' </summary>
    Public Shared Function isValidExpireDate(initString As String) As Boolean
        Dim myResult As Boolean = False
        Try
            Dim myValues() As String = initString.Split("/")
            If myValues.Count = 2 Then
                If myValues(0).Length = 2 And myValues(1).Length = 2 Then
                    If isDate("20" & myValues(1) & "/" & myValues(0) & "/1") Then
                        myResult = True
                    End If

                End If
            End If
        Catch ex As Exception

        End Try

        Return myResult
    End Function

    ''' <summary>
    ''' Returns the same fixed Date, at midnight, on every call.
    ''' </summary>
    Public Shared Function CDateNothing() As Date
        Dim myResult As Date
        myResult = CDate("1899-12-30 00:00:00.000")
        Return myResult
    End Function

    ''' <summary>
    ''' DBNull returns the default. Any other value is converted to Double at run time, so numeric
    ''' text converts and non-numeric text throws InvalidCastException.
    ''' </summary>
    Public Shared Function valDB(initDataRead As Object, Optional initValue As Integer = 0) As Double
        If Convert.IsDBNull(initDataRead) = True Then
            Return initValue
        Else
            Return initDataRead

        End If
    End Function

    ''' <summary>
    ''' Missing tags read as "". That is harmless for the text fields and for Val, but CBool("")
    ''' throws in the Enable or DeleteTran lines and jumps to the outer catch, leaving every later
    ''' field at its default. The inner Trys isolate the start time, the database name and the
    ''' time-period group. Within that group, a failure in startTimePeriod also skips stopTimePeriod
    ''' and the flag.
    ''' </summary>
    Public Shared Function getSqlSettingInfo(initSqlsetting As String) As sqlSettingInfo
        Dim myResult As New sqlSettingInfo
        Try
            With myResult
                .vSqlAddress = getSingleTagXml(initSqlsetting, "sqlAddress")
                .vSqlUserName = getSingleTagXml(initSqlsetting, "sqlUserName")
                .vSqlUserPassword = getSingleTagXml(initSqlsetting, "sqlPassword")
                .vIsEnable = getSingleTagXml(initSqlsetting, "Enable")
                .vIsDeleteAllTranAtEndOfDay = getSingleTagXml(initSqlsetting, "DeleteTran")
                .vAutoUpdateInteval = Val(getSingleTagXml(initSqlsetting, "autoInterval"))

                Try
                    .vStartTimeSynchro = CDate(getSingleTagXml(initSqlsetting, "startTime"))
                Catch ex As Exception

                End Try
                Try
                    .vDataBaseName = getSingleTagXml(initSqlsetting, "databaseName")
                Catch ex As Exception

                End Try
                Try
                    .vStartTimePeriod = CDate(getSingleTagXml(initSqlsetting, "startTimePeriod"))
                    .vStopTimePeriod = CDate(getSingleTagXml(initSqlsetting, "stopTimePeriod"))
                    .vIsUseTimePeriod = CBool(getSingleTagXml(initSqlsetting, "isUseTimePeriod"))

                Catch ex As Exception

                End Try


            End With

        Catch ex As Exception

        End Try
        Return myResult

    End Function

    ''' <summary>
    ''' Strips the characters ' , &amp; % # and ? from an ID.
    ''' </summary>
    Public Shared Function getFormatID(initID As String) As String
        Return initID.Replace("'", "").Replace(",", "").Replace("&", "").Replace("%", "").Replace("#", "").Replace("?", "")
    End Function

    ''' <summary>
    ''' Builds initials from the first letter of each remaining word, keeping case. It skips filler
    ''' words, the listed bracket codes, "1/2", numbers and the empty pieces that double spaces
    ''' leave. A word starting with "(" contributes its second character. For example, "Chicken w.
    ''' Rice (Large)" gives "CRL".
    ''' </summary>
    Public Shared Function getAbbr(initName As String) As String
        Dim myName() As String = initName.Split(" ")
        Dim myResult As String
        Dim mySingleWord As String = ""
        For Each itemWord As String In myName
            itemWord = itemWord.Trim
            If itemWord <> "" And itemWord.ToLower <> "w." And _
                itemWord.ToLower <> "&" And itemWord.ToLower <> "in" And _
                itemWord.ToLower <> "(CB)".ToLower And _
                itemWord.ToLower <> "(LH)".ToLower And _
                itemWord.ToLower <> "(CF)".ToLower And _
                itemWord.ToLower <> "1/2" And _
                IsNumeric(itemWord) = False And _
                itemWord.ToLower <> "or".ToLower Then
                    If itemWord(0) = "(" And itemWord.Count > 1 Then
                        mySingleWord = mySingleWord & itemWord(1)
                    Else
                        mySingleWord = mySingleWord & itemWord(0)

                    End If

            End If
        Next
        myResult = mySingleWord

        Return myResult

    End Function
    ''' <summary>
    ''' Fills a ten-slot array, indices 0 to 9, from tags KDKP0, KDKP1 and so on. A missing or
    ''' non-integer tag leaves 0. An index past 9 throws inside the Try and is skipped.
    ''' </summary>
    Public Shared Function getKitchenDisplayKeyPad(initKeyPad As String) As Integer()
        Dim myResult(9) As Integer
        For i As Integer = 0 To allKeyPadKitchenDisplay.GetUpperBound(0)
            Try
                myResult(i) = CInt(getSingleTagXml(initKeyPad, "KDKP" & i))
            Catch ex As Exception

            End Try

        Next

        Return myResult
    End Function

    ''' <summary>
    ''' Three comma-separated parts are read as R, G and B, so "255,0,0" is red. Anything else is
    ''' looked up by name. FromName does not throw for unknown names, so the default survives only
    ''' when splitting or parsing throws, for example with Nothing or a component above 255.
    ''' </summary>
    Public Shared Function getColorFromString(initString As String, initDefaultColor As Color) As Color
        Dim myColor As Color
        myColor = initDefaultColor

        Dim myStringArray() As String = Nothing
        Try
            myStringArray = initString.Split(",")
            If myStringArray.Length = 3 Then
                myColor = Color.FromArgb(Integer.Parse(myStringArray(0)), Integer.Parse(myStringArray(1)), Integer.Parse(myStringArray(2)))
            Else
                myColor = Color.FromName(initString.Trim)
            End If

        Catch ex As Exception

        End Try

        Return myColor
    End Function

    ''' <summary>
    ''' A named colour gives its name. An opaque unnamed colour gives text such as "255, 128, 0",
    ''' which getColorFromString reads back because Integer.Parse allows the leading spaces. With a
    ''' non-opaque alpha, four parts are written and the reader falls back to FromName.
    ''' </summary>
    Public Shared Function convertColorToString(initColor As Color) As String
        Dim colorConv As System.ComponentModel.TypeConverter
        colorConv = System.ComponentModel.TypeDescriptor.GetConverter(initColor)
        Return colorConv.ConvertToString(initColor)

    End Function

    ''' <summary>
    ''' Prefers track 2, then track 1, and otherwise returns the input unchanged. A track too short
    ''' to accept comes back as "".
    ''' </summary>
    Public Shared Function getCardIDFormat(initString As String) As String
        Dim myResult As String = initString
        Try
            If isContainTrack2(initString) Then
                myResult = getTrack2ForCard(initString)
            ElseIf isContainTrack1(initString) Then
                myResult = getTrack1ForCard(initString)
            Else
                myResult = initString
            End If

        Catch ex As Exception

        End Try

        Return myResult
    End Function

    ''' <summary>
    ''' Wraps non-empty text in double quotes. Empty text is returned as it is.
    ''' </summary>
    Public Shared Function getQuotation(initString As String) As String
        Dim myResult As String = initString
        If initString <> "" Then
            myResult = Chr(34) & initString & Chr(34)
        End If

        Return myResult
    End Function

    Public Shared Function getImageInByte(initImage) As Byte()
        Return Nothing
    End Function

    Public Shared Function loadImageFromRawData(initImageData() As Byte)
        Return Nothing
    End Function

    ''' <summary>
    ''' The string " " is narrowed to a Char. A negative count throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function Space(initNumber As Integer) As String
        Return New String(" ", initNumber)

    End Function
    ''' <summary>
    ''' Generalises the time-section reader. myLen is the length of an empty tag pair, so each step
    ''' removes the content plus the two tags. For "&lt;i&gt;a&lt;/i&gt;&lt;i&gt;b&lt;/i&gt;" and
    ''' tag "i", myLen is 7: it reads "a", cuts 8 characters, reads "b", cuts 8 more and stops at
    ''' "". Empty elements are consumed but not added. Text between blocks breaks the alignment and
    ''' ends the loop through an exception.
    ''' </summary>
    Public Shared Function getListFromXml(initXml As String, initTagName As String) As List(Of String)
        Dim myResult As New List(Of String)
        Dim myDataLine As String = initXml
        Dim myData As String = ""
        Try
            Dim myLen As Integer = ("<" & initTagName & "></" & initTagName & ">").Length
            Do Until myDataLine = ""
                myData = getSingleTagXml(myDataLine, initTagName)
                If myData <> "" Then
                    myResult.Add(myData)
                End If

                myDataLine = myDataLine.Substring(myData.Length + myLen)
            Loop
        Catch ex As Exception

        End Try

        Return myResult

    End Function

    ''' <summary>
    ''' Selects the specifier used by FormatDateTime.
    ''' </summary>
    Public Enum DateFormat
        GeneralDate
        LongDate
        ShortDate
        LongTime
        ShortTime
    End Enum

    ''' <summary>
    ''' Only some of these intervals are handled by DateAdd and DateDiff; the rest fall through
    ''' their Select Case.
    ''' </summary>
    Public Enum DateInterval
        Year
        Quarter
        Month
        DayOfYear
        Day
        WeekOfYear
        Weekday
        Hour
        Minute
        Second
    End Enum

    ''' <summary>
    ''' Splits an address such as "123 Main St" into its street number ("123") and street name
    ''' ("Main St"). An address that does not start with a number is all street name.
    ''' </summary>
    Public Shared Sub setStreeNumberAndStreetName(ByVal initAddress As String, ByRef initStreetNumber As String, ByRef initStreetName As String)
        Dim myAddress As String = initAddress.Trim
        Dim mySpace As Integer = myAddress.IndexOf(" "c)
        ' The trim makes mySpace > 0 mean there is text before the first space. Only the first
        ' character is tested, so "12B Oak Rd" gives "12B" and "Oak Rd", while "123" with no space
        ' is all street name.
        If mySpace > 0 AndAlso Char.IsDigit(myAddress(0)) Then
            initStreetNumber = myAddress.Substring(0, mySpace)
            initStreetName = myAddress.Substring(mySpace + 1).Trim
        Else
            initStreetNumber = ""
            initStreetName = myAddress
        End If
    End Sub

    ''' <summary>
    ''' True when the text holds a run of 13 to 19 digits, spaces or dashes aside, as a card number
    ''' has.
    ''' </summary>
    Public Shared Function isPossibleCreditCardNumber(ByVal initText As String) As Boolean
        ' The lookarounds stop a match from starting or ending inside a longer digit run, so 20
        ' digits in a row do not match. Each digit may be followed by at most one space or dash,
        ' so "1234-5678-9012-3456" matches and "12--34" breaks the run.
        Return System.Text.RegularExpressions.Regex.IsMatch(initText, "(?<!\d)(\d[ -]?){12,18}\d(?!\d)")
    End Function
End Class
