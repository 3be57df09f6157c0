' Sends alerts either by e-mail over SMTP or as a text message through an HTTP SMS service, and
' reports the outcome as a string in which Nothing or an empty string means success. SendSMSAlert
' passes the message to SMSAPI.SendSMS. SendSMS builds a query URL from the SMSAPIUrl setting,
' reads the plain-text reply line by line and turns the first line into an SMSResponseCode.
' CheckKey asks the same service for one key's remaining credits. Keys travel as an array of
' SMSKey values, so credit counts reported by the service are written back into the caller's
' array.
Imports System.Net
Imports System.Net.Mail
Imports ZALTETIX
Imports System.IO
Imports System.Text

Public Class CAlerter
    ''' <summary>
    ''' Returns Nothing once the SMTP server accepts the message, otherwise the exception's own
    ''' message behind a type label. Only the four listed exception types are caught, so any other
    ''' exception reaches the caller after the client is disposed.
    ''' </summary>
    Public Shared Function SendEmailAlert(ByVal fromAddress As String, ByVal toAddress As String, ByVal subject As String, ByVal message As String, _
    ByVal smtpServer As String, ByVal smtpPort As Integer, ByVal user As String, ByVal password As String) As String


        Dim smtpClient As System.Net.Mail.SmtpClient = Nothing

        Dim cResult As String = Nothing

        Try

            smtpClient = New System.Net.Mail.SmtpClient(smtpServer, smtpPort)

            smtpClient.DeliveryMethod = SmtpDeliveryMethod.Network

            ' Credentials are attached only for a non-empty user name, so an empty user sends
            ' without authentication; the password is passed as given.
            If (user IsNot Nothing) AndAlso user.Length > 0 Then smtpClient.Credentials = New System.Net.NetworkCredential(user, password)

            smtpClient.Send(fromAddress, toAddress, subject, message)

            cResult = Nothing

        Catch oEx As ArgumentException

            cResult = MLString.ml_string(175, "ArgumentException: ") & oEx.Message

        Catch oEx As InvalidOperationException

            cResult = MLString.ml_string(176, "InvalidOperationException: ") & oEx.Message

        Catch oEx As SmtpException

            cResult = MLString.ml_string(177, "SmtpException: ") & oEx.Message

        Catch oEx As FormatException

            cResult = MLString.ml_string(312, "FormatException: ") & oEx.Message

        Finally

            ' Dispose runs after success and failure alike; the Nothing check covers a constructor
            ' that threw, for example on an out-of-range port.
            If smtpClient IsNot Nothing Then smtpClient.Dispose()

        End Try

        Return cResult

    End Function

    ''' <summary>
    ''' Unlike SendEmailAlert, success comes back as an empty string rather than Nothing. The credit
    ''' counts that SendSMS writes into the elements of Keys are visible to the caller.
    ''' </summary>
    Public Shared Function SendSMSAlert(ByVal PhoneNumber As String, ByVal Message As String, ByRef Keys() As SMSAPI.SMSKey) As String

        Dim iToBeSent As Integer
        Dim iReply As SMSAPI.SMSResponseCode

        Dim cResult As String = ""

        iReply = SMSAPI.SendSMS(PhoneNumber, Message, MLString.ml_string(178, "BRAREREL"), SMSAPI.ApplicationID.ZALTETIX_Win32_Client_1_0, Keys, iToBeSent)

        Select Case iReply
            Case SMSAPI.SMSResponseCode.InvalidOperation
                cResult = MLString.ml_string(179, "Invalid operation")
            Case SMSAPI.SMSResponseCode.InvalidParameter
                cResult = MLString.ml_string(180, "Invalid parameter")
            Case SMSAPI.SMSResponseCode.InvalidPhoneNumber
                cResult = MLString.ml_string(181, "Invalid phone number")
            Case SMSAPI.SMSResponseCode.MessageTooLong
                cResult = MLString.ml_string(182, "Message too long")
            ' None and UnknownError share the text of Case Else, so a code outside the enum, such
            ' as 8, also reads as an unknown error.
            Case SMSAPI.SMSResponseCode.None, SMSAPI.SMSResponseCode.UnknownError
                cResult = MLString.ml_string(183, "Unknown error")
            Case SMSAPI.SMSResponseCode.NoSMSLeft
                cResult = MLString.ml_string(184, "No SMS left")
            Case SMSAPI.SMSResponseCode.NotEnoughSMSLeft
                cResult = MLString.ml_string(185, "Not enough SMS left")
            Case SMSAPI.SMSResponseCode.NoValidKeysSupplied
                cResult = MLString.ml_string(186, "No valid keys supplied")
            Case SMSAPI.SMSResponseCode.OK
                cResult = ""
            Case SMSAPI.SMSResponseCode.SendError
                cResult = MLString.ml_string(187, "Send error")
            Case Else
                cResult = MLString.ml_string(183, "Unknown error")
        End Select

        Return cResult

    End Function

End Class


Public Class SMSAPI

    ''' <summary>
    ''' Trims the key, strips its hyphens and returns the credits the service lists for it. It
    ''' returns 0 when the key is not listed, the request fails or the reply can't be parsed, so a
    ''' key with no credits looks the same as an error. On a match, key is replaced by the service's
    ''' spelling of it, hyphens included; otherwise it keeps the normalized form.
    ''' </summary>
    Public Shared Function CheckKey(ByRef key As String) As Integer

        Dim iCredits As Integer
        Dim iRet As Integer
        Dim i As Integer

        Dim sResponse As String()
        Dim resp As String

        Dim oKey As WebClient = Nothing
        Dim s As Stream = Nothing
        Dim sb As StringBuilder = Nothing
        Dim sr As StreamReader = Nothing

        Dim pair() As String

        iCredits = 0

        Try

            key = key.Trim()
            key = key.Replace("-", "")

            sb = New StringBuilder
            ' The setting is concatenated directly with the page name, so it has to end where
            ' "smsapi.aspx" can follow.
            sb.Append(My.Settings.SMSAPIUrl)
            sb.Append("smsapi.aspx?op=2")
            sb.Append("&sk=")
            ' For example, " AB-12 " is sent as "sk=AB12".
            sb.Append(key)

            oKey = New WebClient
            s = oKey.OpenRead(sb.ToString)
            sr = New StreamReader(s)

            resp = sr.ReadToEnd()
            ' Lines are split on CR LF with empty lines dropped, and each line is read as
            ' "key:credits".
            sResponse = resp.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)

            For i = 0 To sResponse.Length - 1

                pair = sResponse(i).Split(New Char() {":"c}, StringSplitOptions.RemoveEmptyEntries)

                If pair.Length > 1 Then
                    ' Hyphens are removed from the returned key before the case-sensitive
                    ' comparison. A reply line "AB-12:50" therefore matches "AB12", returns 50 and
                    ' sets key to "AB-12".
                    If pair(0).Replace("-", "").CompareTo(key) = 0 Then
                        iCredits = Integer.Parse(pair(1))
                        key = pair(0)
                        Exit For
                    End If
                End If
            Next

            iRet = iCredits

        Catch oEx As Exception

            ' Any failure, including a non-numeric credit field rejected by Integer.Parse, gives
            ' 0.
            iRet = 0

        Finally
            ' The reader, stream and client are closed in reverse order of creation, whether or
            ' not the request succeeded.
            If sr IsNot Nothing Then
                sr.Close()
                sr = Nothing
            End If
            If s IsNot Nothing Then
                s.Close()
                s = Nothing
            End If
            If oKey IsNot Nothing Then
                oKey.Dispose()
                oKey = Nothing
            End If
            If sb IsNot Nothing Then
                sb = Nothing
            End If
        End Try

        CheckKey = iRet

    End Function

    ''' <summary>
    ''' Line one of the reply is the response code and line two the count sent; each later
    ''' "key:credits" line updates the matching element of keys. ActualCountSent is set to 0 only
    ''' after the reply is read, so a failure before that point leaves the caller's value unchanged.
    ''' Any exception gives SendError.
    ''' </summary>
    Public Shared Function SendSMS(ByVal Phone As String, ByVal Text As String, ByVal From As String, ByVal APPID As ApplicationID, ByRef keys() As SMSKey, ByRef ActualCountSent As Integer) As SMSResponseCode

        Dim iRet As SMSResponseCode
        Dim sResponse As String()
        Dim i As Integer
        Dim j As Integer
        Dim resp As String
        Dim oKey As WebClient = Nothing
        Dim s As Stream = Nothing
        Dim sr As StreamReader = Nothing
        Dim pair() As String
        Dim sb As StringBuilder = Nothing


        Try

            sb = New StringBuilder
            sb.Append(My.Settings.SMSAPIUrl)
            sb.Append("smsapi.aspx?op=1")

            'application id
            sb.Append("&a=")
            ' The enum is sent as its number, e.g. ZALTETIX_Win32_Client_1_0 is sent as "a=1".
            sb.Append(CType(APPID, Integer))

            'keys
            Dim key As SMSKey
            ' Each key adds its own sk parameter, so keys a and b give "&sk=a&sk=b", and an empty
            ' array adds none.
            For Each key In keys
                sb.Append("&sk=")
                sb.Append(Web.HttpUtility.UrlEncode(key.Key))
            Next

            'phone
            sb.Append("&to=")
            sb.Append(Web.HttpUtility.UrlEncode(Phone))

            'text
            sb.Append("&text=")
            sb.Append(Web.HttpUtility.UrlEncode(Text))

            'from
            sb.Append("&from=")
            sb.Append(Web.HttpUtility.UrlEncode(From))

            oKey = New WebClient
            s = oKey.OpenRead(sb.ToString)
            sr = New StreamReader(s)

            resp = sr.ReadToEnd()
            sResponse = resp.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)

            ActualCountSent = 0

            If sResponse.Length > 0 Then

                ' CType accepts any integer, so a number outside SMSResponseCode is passed on
                ' unchanged.
                iRet = CType(Integer.Parse(sResponse(0)), SMSResponseCode)

                ' A reply of only a code and a count leaves ActualCountSent at 0. The reply "0",
                ' "2", "K1:48" sets it to 2 and sets K1's Credits to 48.
                If iRet = SMSResponseCode.OK And sResponse.Length > 2 Then

                    ActualCountSent = Integer.Parse(sResponse(1))

                    For i = 2 To sResponse.Length - 1
                        pair = sResponse(i).Split(New Char() {":"c}, StringSplitOptions.RemoveEmptyEntries)

                        If pair.Length > 1 Then
                            For j = 0 To keys.Length - 1
                                ' The match is exact, hyphens included, unlike CheckKey. With
                                ' duplicate keys only the first one is updated, and a returned key
                                ' that matches no element is ignored.
                                If pair(0).CompareTo(keys(j).Key) = 0 Then
                                    keys(j).Credits = Integer.Parse(pair(1))
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            Else
                iRet = SMSResponseCode.SendError
            End If

            ' Returning inside Try still runs Finally, so the streams are closed before the caller
            ' receives the code.
            Return iRet

        Catch oex As Exception
            iRet = SMSResponseCode.SendError
        Finally

            If sr IsNot Nothing Then
                sr.Close()
                sr = Nothing
            End If
            If s IsNot Nothing Then
                s.Close()
                s = Nothing
            End If
            If oKey IsNot Nothing Then
                oKey.Dispose()
                oKey = Nothing
            End If
            If sb IsNot Nothing Then
                sb = Nothing
            End If

        End Try

        Return iRet

    End Function

    ''' <summary>
    ''' Because this is a structure, copies are independent, and only writes made through the array
    ''' index, as SendSMS does, change the caller's data.
    ''' </summary>
    Public Structure SMSKey
        Dim Key As String
        Dim Credits As Integer
        Public Sub New(ByVal sKey As String, ByVal iCredits As Integer)
            Me.Key = sKey
            Me.Credits = iCredits
        End Sub
    End Structure

    Public Enum ApplicationID
        None = 0
        ZALTETIX_Win32_Client_1_0 = 1
    End Enum

    ''' <summary>
    ''' The values match the literal op numbers in the URLs: 1 when sending and 2 when querying a
    ''' key.
    ''' </summary>
    Public Enum Operation
        SendSMS = 1
        QueryKeys = 2
    End Enum

    ''' <summary>
    ''' SendSMS reads these from the first reply line: 0 is success, and every other value is an
    ''' error.
    ''' </summary>
    Public Enum SMSResponseCode
        None = -3
        UnknownError = -2
        InvalidOperation = -1
        OK = 0
        SendError = 1
        InvalidParameter = 2
        NoValidKeysSupplied = 3
        NoSMSLeft = 4
        NotEnoughSMSLeft = 5
        MessageTooLong = 6
        InvalidPhoneNumber = 7
    End Enum

End Class
