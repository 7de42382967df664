Imports Extended.Common.My.Resources


''' <summary>
''' Turns a DateTime into a phrase relative to today, such as yesterday or a weekday within the next
''' or last week, built from resource strings. Outside seven days in either direction, it falls back
''' to the DateFormat and TimeFormat patterns.
''' </summary>
Public Class VerbalDateFormatter

#Region "Properties"
  Private _TimeFormat As String = "HH:mm"
  Public Property TimeFormat() As String
    Get
      Return _TimeFormat
    End Get
    Set(ByVal Value As String)
      _TimeFormat = Value
    End Set
  End Property

  ''' <summary>
  ''' "d" is the standard short-date pattern, so its output follows the current culture.
  ''' </summary>
  Private _DateFormat As String = "d"
  Public Property DateFormat() As String
    Get
      Return _DateFormat
    End Get
    Set(ByVal Value As String)
      _DateFormat = Value
    End Set
  End Property

  Private _DayFormat As String = "dddd"
  Public Property DayFormat() As String
    Get
      Return _DayFormat
    End Get
    Set(ByVal Value As String)
      _DayFormat = Value
    End Set
  End Property

  ''' <summary>
  ''' When True, VerbalDate_TimeAt and a space are placed before the time text.
  ''' </summary>
  Private _InsertAt As Boolean = True
  Public Property InsertAt() As Boolean
    Get
      Return _InsertAt
    End Get
    Set(ByVal Value As Boolean)
      _InsertAt = Value
    End Set
  End Property

#End Region

#Region "Functions"

  Public Function GetVerbalDate(ByVal [date] As DateTime) As String
    Dim timeOfDay As TimeSpan = [date].TimeOfDay

    ' A value at exactly midnight (zero ticks) counts as a date with no time, so no time is
    ' appended.
    If timeOfDay.Ticks = 0 Then

      Dim datedifference As TimeSpan = [date].Subtract(DateTime.Today)
      ' Both operands are at midnight, so the difference is a whole number of days. For example,
      ' today plus 3 days gives 3 and selects the next-weekday phrase.
      Dim totaldays As Double = Math.Ceiling(datedifference.TotalDays)
      ' Differences beyond seven days in either direction go to Case Else, so -8 gives the plain
      ' DateFormat string.
      Select Case totaldays
        Case -3, -4, -5, -6, -7
          Return VerbalDate_Last & " " & [date].ToString(DayFormat)
        Case -1
          Return VerbalDate_Yesterday
        Case -2
          Return VerbalDate_DayBefore
        Case 0
          Return VerbalDate_Today
        Case 1
          Return VerbalDate_Tommorow
        Case 2
          Return VerbalDate_DayAfter
        Case 3, 4, 5, 6, 7
          Return VerbalDate_Next & " " & [date].ToString(DayFormat)
        Case Else
          Return [date].ToString(DateFormat)
      End Select

    Else

      Dim timeat As String = ""
      If InsertAt Then timeat = VerbalDate_TimeAt & " "
      Dim timestr As String = [date].ToString(TimeFormat)

      ' Only the date part is compared, so the time of day does not shift the count; yesterday at
      ' 23:59 still gives -1.
      Dim datedifference As TimeSpan = [date].Date.Subtract(DateTime.Today)
      Dim totaldays As Double = Math.Ceiling(datedifference.TotalDays)
      Select Case totaldays
        Case -3, -4, -5, -6, -7
          Return VerbalDate_Last & " " & [date].ToString(DayFormat) & " " & timeat & timestr
        Case -1
          Return VerbalDate_Yesterday & " " & timeat & timestr
        Case -2
          Return VerbalDate_DayBefore & " " & timeat & timestr
        Case 0
          Return VerbalDate_Today & " " & timeat & timestr
        Case 1
          Return VerbalDate_Tommorow & " " & timeat & timestr
        Case 2
          Return VerbalDate_DayAfter & " " & timeat & timestr
        Case 3, 4, 5, 6, 7
          Return VerbalDate_Next & " " & [date].ToString(DayFormat) & " " & timeat & timestr
        Case Else
          ' Outside the week, the InsertAt prefix is not used, and the output is the date and time
          ' patterns joined by a space.
          Return [date].ToString(DateFormat) & " " & [date].ToString(TimeFormat)
      End Select
    End If
  End Function

#End Region

End Class
