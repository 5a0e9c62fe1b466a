Public Class Constants
    ''' <summary>
    ''' Day, abbreviated month name from the current culture, and four-digit year, separated by
    ''' hyphens.
    ''' </summary>
    Public Const DateFormat = "dd-MMM-yyyy"
    ''' <summary>
    ''' hh is a 12-hour clock and tt is the AM/PM designator.
    ''' </summary>
    Public Const DateTimeFormat = "dd-MMM-yyyy hh:mm tt"
End Class
