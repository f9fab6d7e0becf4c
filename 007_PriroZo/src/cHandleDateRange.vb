''' <summary>
''' Exposes a date-range selection to COM under fixed class, interface and events GUIDs: callers set
''' a range kind and financial-year bounds, then read back from and to dates. Two private helpers
''' turn a month number into its calendar quarter and into that quarter's first month, the second
''' building on the first. Any exception in them goes to the instance's exception handler, and the
''' helper then returns zero.
''' </summary>
<ComClass(cHandleDateRange.ClassId, cHandleDateRange.InterfaceId, cHandleDateRange.EventsId)> _
Public Class cHandleDateRange

    Public Const ClassId As String = "8F9DC189-38CB-4784-8B38-89E266EB9D67"
    Public Const InterfaceId As String = "0B3B7999-1604-44ed-97B0-513DB9511720"
    Public Const EventsId As String = "5BCAAF28-5E52-4498-8534-5DDA4EDBAF59"

    ''' <summary>
    ''' None is the first member, so it is the value muDateRangeType holds until
    ''' SelectedDateRangeType is set.
    ''' </summary>
    Public Enum DateRangeType
        None
        Today
        ThisWeek
        ThisMonth
        ThisQuarter
        ThisYear
        NextWeek
        LastWeek
        LastMonth
        LastQuarter
        LastYear
        FinancialYear
        Yesterday
    End Enum

    Private mbIsWebApplication As Boolean = False
    Private mdtFromDate As Date
    Private mdtToDate As Date
    Private mdtFinYrStart As Date
    Private mdtFinYrEnd As Date
    Private muDateRangeType As DateRangeType
    Private msErrorMessage As String
    Private moException As New cException

    Public Property IsWebApplication() As Boolean
        Get
            Return mbIsWebApplication
        End Get
        Set(ByVal value As Boolean)
            mbIsWebApplication = value
        End Set
    End Property

    Public ReadOnly Property FromDate() As Date
        Get
            Return mdtFromDate
        End Get
    End Property
    Public ReadOnly Property ToDate() As Date
        Get
            Return mdtToDate
        End Get
    End Property
    Public Property FinancialYearStart() As Date
        Get
            Return mdtFinYrStart
        End Get
        Set(ByVal value As Date)
            mdtFinYrStart = value
        End Set
    End Property
    Public Property FinancialYearEnd() As Date
        Get
            Return mdtFinYrEnd
        End Get
        Set(ByVal value As Date)
            mdtFinYrEnd = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only, so callers can set the range kind but cannot read it back through this class.
    ''' </summary>
    Public WriteOnly Property SelectedDateRangeType() As DateRangeType
        Set(ByVal value As DateRangeType)
            muDateRangeType = value
        End Set
    End Property

    ''' <summary>
    ''' Expects a month from 1 to 12; month 0 still gives quarter 1, because -1 \ 3 truncates to 0.
    ''' </summary>
    Private Function GetQuarterOfTheMonth(ByVal iMonth As Integer) As Integer
        ' Starts at zero, which is what is returned if the arithmetic throws.
        Dim iQtr As Integer = Nothing
        Try
            ' Integer division groups months in threes: months 1-3 give 0, 4-6 give 1, and month 8
            ' gives 7 \ 3 = 2, then quarter 3.
            iQtr = ((iMonth - 1) \ 3)
            iQtr = iQtr + 1
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
        Return iQtr
    End Function
    Private Function GetCurrentQuarterStartMonth(ByVal iCurMonth As Integer) As Integer
        Dim iCurQtr As Integer = Nothing
        Dim iStartMonth As Integer = Nothing
        Try
            iCurQtr = GetQuarterOfTheMonth(iCurMonth)
            ' Quarter 3 gives 1 + 2 * 3 = 7, so quarters 1 to 4 start at months 1, 4, 7 and 10.
            iStartMonth = 1 + (iCurQtr - 1) * 3
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

        Return iStartMonth
    End Function

End Class
