' Describes a scheduled job (the app it runs, its actions per version, its target hosts and its
' recurrence and repeat settings) and turns that data into readable text. AsScheduleSummary checks
' the schedule fields in a fixed order and returns either the first error it meets or one summary
' sentence. AddToChangeTree and AsActionSummary build display and diff values from that summary
' and from the Actions dictionary. Actions is keyed by the version's string form, and
' MigrateInstance moves an app instance key between those entries, adding or dropping entries as
' needed. Clone gives an independent copy through a JSON round trip.
Imports Newtonsoft.Json

Public Class JobInfo
  Inherits CrossAppDomainObject
  Implements IChangeTreeGenerator(Of Topology, JobInfo)

  ''' <summary>
  ''' This method implements the IChangeTreeGenerator interface to produce a ChangeTree
  ''' object that contains the changes between the current instance (which represents 
  ''' the current topology) and a previous instance.  The changes are accumulated into
  ''' paramter "root".
  ''' </summary>
  Public Sub AddToChangeTree(currentTopology As Topology,
                             previousTopology As Topology,
                             ByRef root As ChangeTree,
                             previous As JobInfo) Implements IChangeTreeGenerator(Of Topology, JobInfo).AddToChangeTree

    Dim tree As ChangeTree = root

    ' Each Compare call passes a label and a selector that reduces a job and its topology to one
    ' comparable value; both the current and the previous topology/job pairs are supplied.
    tree.Compare(Of Topology, JobInfo)(currentTopology, previousTopology, "App", Me, previous,
                                        Function(t, x)
                                          ' The app is found by matching its InstanceID to the
                                          ' job's AppID. When no app matches, the empty string is
                                          ' used, so two jobs whose apps are both missing give
                                          ' equal values.
                                          Dim app = t.Apps.Values.FirstOrDefault(Function(z) z.InstanceID = x.AppID)
                                          Return If(app?.Name, String.Empty)
                                        End Function, False)

    ' Versions compares the job's Actions dictionary entry by entry as JobActionInfo values rather
    ' than as one string.
    tree.Compare(Of Topology, JobInfo, JobActionInfo)(currentTopology, previousTopology, "Versions", Me, previous, Function(t, x) x.Actions, False)

    tree.Compare(Of Topology, JobInfo)(currentTopology, previousTopology, "StartDate", Me, previous,
                                       Function(t, x)
                                         ' A missing date becomes the empty string, so going from
                                         ' no date to a date shows as a change from blank.
                                         Return If(Not x.StartDate.HasValue, String.Empty, x.StartDate.ToString())
                                       End Function, False)

    tree.Compare(Of Topology, JobInfo)(currentTopology, previousTopology, "ExpirationDate", Me, previous,
                                       Function(t, x)
                                         Return If(Not x.ExpirationDate.HasValue, String.Empty, x.ExpirationDate.ToString())
                                       End Function, False)

    tree.Compare(Of Topology, JobInfo)(currentTopology, previousTopology, "Hosts", Me, previous,
                                       Function(t, x)
                                         ' The host summary needs the topology, so each side is
                                         ' summarised against its own topology.
                                         Return x.Hosts.AsChangeTreeSummary(t)
                                       End Function, False)

    tree.Compare(Of Topology, JobInfo)(currentTopology, previousTopology, "HostSelection", Me, previous,
                                       Function(t, x)
                                         ' Only AllHosts gives the first text; every other
                                         ' selection value is reported as one host.
                                         Return If(x.HostSelection = JobHostSelection.AllHosts, "Run On All Hosts", "Run On One Host")
                                       End Function, False)

    tree.Compare(Of Topology, JobInfo)(currentTopology, previousTopology, "Disabled", Me, previous,
                                       Function(t, x)
                                         Return x.Disabled
                                       End Function, False)

    tree.Compare(Of Topology, JobInfo)(currentTopology, previousTopology, "Schedule", Me, previous,
                                       Function(t, x)
                                         ' A schedule that fails validation still produces a value
                                         ' ("Error - " plus the message), so a broken schedule
                                         ' shows up as a changed value and not as a blank.
                                         Dim result = x.AsScheduleSummary(t)
                                         ' VB string comparison treats Nothing as equal to
                                         ' String.Empty, so a successful result, whose ErrorText
                                         ' is Nothing, takes the Else branch.
                                         If result.ErrorText <> String.Empty Then
                                           Return $"Error - {result.ErrorText}"
                                         Else
                                           Return result.Summary
                                         End If
                                       End Function, False)
    ' Recorded once, for the current job only, under a name the Schedule entry does not use.
    Dim schedule = Me.AsScheduleSummary(currentTopology)
    If schedule.ErrorText <> String.Empty Then tree.IncludeError("Schedule Error", schedule.ErrorText, Nothing)
  End Sub


  Public Function Clone() As JobInfo
    ' Serialising and deserialising gives a deep copy: the Actions dictionary and the recurrence
    ' lists are new objects, but only members that Json.NET writes out are carried over.
    Return JsonConvert.DeserializeObject(Of JobInfo)(JsonConvert.SerializeObject(Me))
  End Function

  Public Property ID As Guid
  Public Property Name As String
  Public Property AppID As Guid
  ''' <summary>
  ''' Keys are the action's Version.ToString(); MigrateInstance removes and adds entries using that
  ''' same key form.
  ''' </summary>
  Public Property Actions As New SortedDictionary(Of String, JobActionInfo)

  Public Property Hosts As New HostAssignment With {.UseDefault = True}
  Public Property HostSelection As JobHostSelection = JobHostSelection.SingleHost
  Public Property Disabled As Boolean = False

  Public Property ScheduleSummary As String

  Public Property StartDate As DateTime?
  ''' <summary>
  ''' Shown in the summary only when greater than zero.
  ''' </summary>
  Public Property StartAdditionalRandomMinutes As Integer
  Public Property ExpirationDate As DateTime?

  Public Property Recurrence As JobRecurrence = JobRecurrence.OneTimeOnly
  Public Property RecurDailyInterval As Integer
  Public Property RecurWeeklyInterval As Integer
  ''' <summary>
  ''' These lists hold display strings joined by AsDisplayString; a full list (7 weekdays, 12
  ''' months) is summarised as "every day" or "every month".
  ''' </summary>
  Public Property RecurWeeklyDays As New List(Of String)
  Public Property RecurMonthlyMonths As New List(Of String)
  Public Property RecurMonthlyDaySpecifier As New List(Of String)
  Public Property RecurMonthlyWeekSpecifier As New List(Of String)
  Public Property RecurMonthlyWeekDaySpecifier As New List(Of String)

  Public Property RepeatEnabled As Boolean = False
  Public Property RepeatInterval As Integer
  Public Property RepeatUnit As JobRepeatUnit = JobRepeatUnit.Hours
  Public Property RepeatDurationInterval As Integer
  Public Property RepeatDurationUnit As JobRepeatDurationUnit = JobRepeatDurationUnit.Indefinitely

  ''' <summary>
  ''' Worked example: a 08:30:00 start, Daily with interval 2, and repeating every 15 Minutes for 3
  ''' Hours gives "At 08:30:00, every 2 days, repeat every 15 minutes For 3 hours, starting On"
  ''' followed by the start date.
  ''' </summary>
  Public Function AsScheduleSummary(topology As Topology) As ScheduleSummaryResult
    Dim resultobj As New ScheduleSummaryResult
    Dim summary As New Text.StringBuilder
    ' Every later branch reads StartDate.Value, so this guard has to stay first.
    If Not StartDate.HasValue Then
      Return New ScheduleSummaryResult With {.ErrorText = "<Start Date Missing>"}
    End If
    summary.Append($"At {StartDate.Value:HH:mm:ss}")
    If StartAdditionalRandomMinutes > 0 Then
      summary.Append($" (+{StartAdditionalRandomMinutes} minute random delay)")
    End If
    ' OneTimeOnly adds only the date here; recurrence values other than the four listed add
    ' nothing.
    Select Case Recurrence
      Case JobRecurrence.OneTimeOnly
        summary.Append($" on {StartDate.Value:yyyy-MM-dd}")
      Case JobRecurrence.Daily
        If RecurDailyInterval <= 0 Then
          Return New ScheduleSummaryResult With {.ErrorText = "Daily interval must be greater than 0"}
        End If
        summary.Append(", every ")
        If RecurDailyInterval = 1 Then
          summary.Append("day")
        Else
          summary.Append($"{RecurDailyInterval} days")
        End If
      Case JobRecurrence.Weekly
        ' The weekly interval is accepted only in the range 1 to 52.
        If RecurWeeklyInterval <= 0 OrElse
          RecurWeeklyInterval > 52 Then
          Return New ScheduleSummaryResult With {.ErrorText = "Weekly interval must be between 1 And 52"}
        End If
        If RecurWeeklyDays Is Nothing OrElse
           RecurWeeklyDays.Count = 0 Then
          Return New ScheduleSummaryResult With {.ErrorText = "At least one day Of the week must be selected"}
        End If
        summary.Append($", every {If(RecurWeeklyDays.Count = 7, "day", RecurWeeklyDays.AsDisplayString())}")
        If RecurWeeklyInterval = 1 Then
          summary.Append(" Of every week")
        Else
          summary.Append($", every {RecurWeeklyInterval} weeks")
        End If
      Case JobRecurrence.Monthly
        If RecurMonthlyMonths Is Nothing OrElse RecurMonthlyMonths.Count = 0 Then
          Return New ScheduleSummaryResult With {.ErrorText = "At least one month must be selected"}
        End If
        ' This passes when day-of-month specifiers exist, or when both week and weekday specifiers
        ' exist. For example, choosing "first" with no weekday and no days is rejected.
        If (RecurMonthlyDaySpecifier Is Nothing OrElse RecurMonthlyDaySpecifier.Count = 0) AndAlso
           ((RecurMonthlyWeekSpecifier Is Nothing OrElse RecurMonthlyWeekSpecifier.Count = 0) OrElse (RecurMonthlyWeekDaySpecifier Is Nothing OrElse RecurMonthlyWeekDaySpecifier.Count = 0)) Then
          Return New ScheduleSummaryResult With {.ErrorText = "Either days Or weeks Of the month must be selected"}
        End If
        ' Day-of-month specifiers win when both forms are filled in; the week/weekday pair is then
        ' ignored.
        If RecurMonthlyDaySpecifier IsNot Nothing AndAlso RecurMonthlyDaySpecifier.Count > 0 Then
          summary.Append($" On day{If(RecurMonthlyDaySpecifier.Count > 1, "s", String.Empty)} {RecurMonthlyDaySpecifier.AsDisplayString()}")
        Else
          summary.Append($" On the {RecurMonthlyWeekSpecifier.AsDisplayString()} {RecurMonthlyWeekDaySpecifier.AsDisplayString()}")
        End If
        If RecurMonthlyMonths.Count = 12 Then
          summary.Append(" Of every month")
        Else
          summary.Append($" Of {RecurMonthlyMonths.AsDisplayString()}")
        End If
    End Select
    ' Interval and duration are both converted to seconds so they can be compared; 2 Hours becomes
    ' 7200. A None unit leaves the raw number unscaled.
    Dim repeatValue As Long = RepeatInterval
    Select Case RepeatUnit
      Case JobRepeatUnit.Minutes
        repeatValue *= 60
      Case JobRepeatUnit.Hours
        repeatValue *= 60 * 60
      Case JobRepeatUnit.Days
        repeatValue *= 60 * 60 * 24
    End Select

    Dim repeatDurationValue As Long = RepeatDurationInterval
    Select Case RepeatDurationUnit
      Case JobRepeatDurationUnit.Minutes
        repeatDurationValue *= 60
      Case JobRepeatDurationUnit.Hours
        repeatDurationValue *= 60 * 60
      Case JobRepeatDurationUnit.Days
        repeatDurationValue *= 60 * 60 * 24
      Case JobRepeatDurationUnit.Indefinitely
        ' Long.MaxValue makes the comparison below always pass for an indefinite duration.
        repeatDurationValue = Long.MaxValue
    End Select
    ' This check comes before the RepeatEnabled test, so it also applies when repetition is off.
    ' For example, 2 hours against a 1-hour duration gives 7200 > 3600, which is an error.
    If repeatDurationValue < repeatValue Then
      Return New ScheduleSummaryResult With {.ErrorText = "The repetition interval must be less than Or equal To the repetition duration"}
    End If
    If RepeatEnabled Then
      ' The interval has to be positive only when repetition is enabled.
      If RepeatInterval <= 0 Then
        Return New ScheduleSummaryResult With {.ErrorText = "Repeat interval must be greater than 0"}
      End If
      Select Case RepeatUnit
        Case JobRepeatUnit.Minutes
          summary.Append($", repeat every {RepeatInterval} minute{If(RepeatInterval = 1, String.Empty, "s")}")
        Case JobRepeatUnit.Hours
          summary.Append($", repeat every {RepeatInterval} hour{If(RepeatInterval = 1, String.Empty, "s")}")
        Case JobRepeatUnit.Days
          summary.Append($", repeat every {RepeatInterval} day{If(RepeatInterval = 1, String.Empty, "s")}")
        Case JobRepeatUnit.None
          Return New ScheduleSummaryResult With {.ErrorText = "Repeat Is enabled but no repeat unit Is selected"}
      End Select
      ' An indefinite duration is exempt from the positive-interval rule.
      If RepeatDurationInterval <= 0 AndAlso RepeatDurationUnit <> JobRepeatDurationUnit.Indefinitely Then
        Return New ScheduleSummaryResult With {.ErrorText = "The repetition duration interval must be greater than 0"}
      End If
      Select Case RepeatDurationUnit
        Case JobRepeatDurationUnit.Minutes
          summary.Append($" For {RepeatDurationInterval} minute{If(RepeatDurationInterval = 1, String.Empty, "s")}")
        Case JobRepeatDurationUnit.Hours
          summary.Append($" For {RepeatDurationInterval} hour{If(RepeatDurationInterval = 1, String.Empty, "s")}")
        Case JobRepeatDurationUnit.Days
          summary.Append($" For {RepeatDurationInterval} day{If(RepeatDurationInterval = 1, String.Empty, "s")}")
        Case JobRepeatDurationUnit.Indefinitely
          summary.Append(" indefinitely")
        Case Else
          Return New ScheduleSummaryResult With {.ErrorText = "Repeat Is enabled but no repetition duration unit Is selected"}
      End Select
    End If

    ' OneTimeOnly already printed its date above, so only the recurring kinds append a start date
    ' here.
    Select Case Recurrence
      Case JobRecurrence.Weekly, JobRecurrence.Monthly, JobRecurrence.Daily
        summary.Append($", starting On {StartDate.Value: yyyy-MM-dd}")
    End Select

    If ExpirationDate.HasValue Then
      ' Unlike the start date, the expiry shows both date and time.
      summary.Append($", expiring on {ExpirationDate.Value:yyyy-MM-dd HH:mm:ss}")
    End If

    Return New ScheduleSummaryResult With {.Summary = summary.ToString()}
  End Function

  ''' <summary>
  ''' Lists the distinct method display strings across all actions, or a placeholder when there are
  ''' no actions or none has AppMethodInfo.
  ''' </summary>
  Public Function AsActionSummary(t As Topology) As String
    If Actions Is Nothing OrElse Actions.Count = 0 Then
      Return "<No Action Specified>"
    End If
    Dim appmethods As New List(Of String)
    For Each action In Actions.Values
      If action.AppMethodInfo IsNot Nothing Then
        appmethods.Add(action.AppMethodInfo.DisplayString)
      End If
    Next
    ' Several versions can point at the same method; Distinct keeps the first of each and
    ' preserves the sorted key order.
    appmethods = appmethods.Distinct.ToList
    If appmethods.Count <= 0 Then
      Return "<No Action Specified>"
    End If
    Dim summarybuilder As New Text.StringBuilder
    Dim sep As String = String.Empty
    ' The separator is empty before the first item, so the result reads "A / B" with no leading
    ' separator.
    For Each item In appmethods
      summarybuilder.Append($"{sep}{item}")
      If sep = String.Empty Then
        sep = " / "
      End If
    Next
    Return summarybuilder.ToString
  End Function

  ''' <summary>
  ''' Moves instanceKey from currentAction to the action for newVersion, creating that action under
  ''' the key newVersion.ToString() if it does not exist.
  ''' </summary>
  Public Function MigrateInstance(currentAction As JobActionInfo,
                                  instanceKey As String,
                                  newVersion As Version) As OperationResult(Of Boolean)

    If currentAction.AppInstanceKeys.Contains(instanceKey) Then
      currentAction.AppInstanceKeys.Remove(instanceKey)
    End If
    ' An action left with no instance keys is removed from Actions, found by the same
    ' Version.ToString() key used when it was added.
    If currentAction.AppInstanceKeys.Count = 0 Then
      Actions.Remove(currentAction.Version.ToString)
    End If

    ' If newVersion equals the version just removed, no match is found and a fresh action holding
    ' only this key is created.
    Dim newAction = Actions.Values.FirstOrDefault(Function(z) z.Version = newVersion.ToString)
    If newAction Is Nothing Then
      newAction = New JobActionInfo With {
        .AppID = AppID,
        .Version = newVersion
      }
      newAction.AppInstanceKeys.Add(instanceKey)
      Actions.Add(newVersion.ToString, newAction)
    Else
      If Not newAction.AppInstanceKeys.Contains(instanceKey) Then
        newAction.AppInstanceKeys.Add(instanceKey)
      End If
    End If

    ' The only return statement, so the method gives True whenever it completes normally.
    Return True

  End Function

  ''' <summary>
  ''' AsScheduleSummary sets exactly one of these: Summary on success, ErrorText on the first failed
  ''' check.
  ''' </summary>
  Public Class ScheduleSummaryResult
    Public Summary As String
    Public ErrorText As String
  End Class

End Class
