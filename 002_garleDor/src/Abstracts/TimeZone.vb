Namespace Abstracts
    ''' <summary>
    ''' The clock of a market's time zone.
    ''' </summary>
    Public NotInheritable Class TimeZone

        Public Enum TimeZones
            EST
        End Enum

        ''' <summary>
        ''' Now, in the given zone (daylight saving included).
        ''' </summary>
        Public Shared Function GetTime(ByVal e As TimeZones) As Date
            Return TimeZoneInfo.ConvertTime(Date.Now, FindZone(e))
        End Function

        Private Shared Function FindZone(ByVal e As TimeZones) As TimeZoneInfo
            ' Windows names the zone "Eastern Standard Time", other systems "America/New_York".
            Try
                Return TimeZoneInfo.FindSystemTimeZoneById("Eastern Standard Time")
            Catch ex As TimeZoneNotFoundException
                Return TimeZoneInfo.FindSystemTimeZoneById("America/New_York")
            End Try
        End Function

    End Class
End Namespace
