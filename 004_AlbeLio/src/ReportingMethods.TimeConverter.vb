Imports System.Drawing.Color
Imports ExcelAPI = Microsoft.Office.Interop.Excel
Imports AlbeLio.IReportAutoGrader

Partial Public Module ReportingMethods

#Region "Global Methods"
#Region "Time Converter Methods"


    ''' <summary>
    ''' Takes a ticks value (which can be obtained by using the "Ticks" property of the timespan format, 
    ''' or by subtracting from the session start time ticks the DateTime method
    ''' </summary>
    ''' <param name="value"> Type long, to be passed in. Passed in ticks value </param>
    ''' <returns>returns a double value, specifying the time in seconds</returns>
    Public Function ReturnSecondsFromTicks(ByVal value As Long) As Double
        ' Please note that this conversion provides us the time in decimals. This means that 6.5 seconds could be returned.
        Return CDbl(IIf(value < 0, 0, Math.Round(TimeSpan.FromTicks(value).TotalSeconds, 2)))
    End Function
#End Region
#End Region

End Module
