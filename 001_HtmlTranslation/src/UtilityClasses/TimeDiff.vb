' Measures the time elapsed since construction or the last Reset. GetDiff reads the clock on each
' call and leaves the start time as it is.
Namespace UtilityClasses
Public Class TimeDiff
    Enum eDateType
        None = 0
        Years
        Months
        Weeks
        Days
        Hours
        Mins
        Secs
        MilliSec
    End Enum
    Dim m_dt1 As Date
    Dim m_dt2 As Date


    Public Sub New()
        ' Set the first "starting" time
        m_dt1 = Now()
    End Sub

    ''' <summary>
    ''' Only Secs and MilliSec compute a value. Every other type falls through and returns 0.
    ''' </summary>
    Public Function GetDiff(ByVal dateType As eDateType) As Long

        m_dt2 = Now()

        Select Case dateType
            Case eDateType.Secs
                Return DateDiff(DateInterval.Second, m_dt1, m_dt2)
            Case eDateType.MilliSec
                Dim dblValue As Double
                Dim dblFirstValue As Double = m_dt1.ToOADate()
                Dim dblSecondValue As Double = m_dt2.ToOADate()


                dblValue = dblSecondValue - dblFirstValue
                Dim DtTime As Date
                DtTime = Date.FromOADate(dblValue)
                ' Whole seconds times 1000, plus the millisecond part of the OLE-date difference
                ' between the two times.
                GetDiff = DateDiff(DateInterval.Second, m_dt1, m_dt2) * 1000 + DtTime.Millisecond

        End Select

    End Function

    Public Sub Reset()
        m_dt1 = Now()
    End Sub


End Class

End Namespace
