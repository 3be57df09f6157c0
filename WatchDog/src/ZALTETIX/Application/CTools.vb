Imports System.Collections.Specialized
Imports ZALTETIX.Common

Namespace ZALTETIX.Application
    ''' <summary>
    ''' Maps stored numbers (protocol, alert type, status) to the names the grids and combos show,
    ''' and converts rule times between the database's DateTime and the rule's TimeSpan.
    ''' </summary>
    Public Module CTools
        ''' <summary>
        ''' Lists every MonitorProtocol except LENGHT, in GetValues order (ascending by value),
        ''' keyed by number and named by its enum name.
        ''' </summary>
        Public Function getProtocolDataMap() As ListDictionary
            Dim map As New ListDictionary
            For Each p As MonitorProtocol In [Enum].GetValues(GetType(MonitorProtocol))
                If p <> MonitorProtocol.LENGHT Then map.Add(CInt(p), p.ToString())
            Next
            Return map
        End Function

        ''' <summary>
        ''' Offers only three notification types, with fixed display names rather than enum names.
        ''' </summary>
        Public Function getAlertDataMap() As ListDictionary
            Dim map As New ListDictionary
            map.Add(CInt(NotificationType.EMAIL), "Email")
            map.Add(CInt(NotificationType.SMS), "SMS")
            map.Add(CInt(NotificationType.POPUP_WINDOW), "Popup")
            Return map
        End Function

        ''' <summary>
        ''' Includes every StatusCode, with the enum name as the text shown.
        ''' </summary>
        Public Function getStatusDataMap() As ListDictionary
            Dim map As New ListDictionary
            For Each s As StatusCode In [Enum].GetValues(GetType(StatusCode))
                map.Add(CInt(s), s.ToString())
            Next
            Return map
        End Function

        ''' <summary>
        ''' Puts the time of day on today's date, so 9:30 gives today at 09:30. A span of 24 hours
        ''' or more moves into a later day.
        ''' </summary>
        Public Function DateTimeFromTimeSpan(ByVal time As TimeSpan) As DateTime
            Return DateTime.Today.Add(time)
        End Function

        ''' <summary>
        ''' Drops the date and keeps the time of day. This reverses DateTimeFromTimeSpan only for
        ''' spans shorter than a day.
        ''' </summary>
        Public Function TimeSpanFromDateTime(ByVal time As DateTime) As TimeSpan
            Return time.TimeOfDay
        End Function
    End Module
End Namespace
