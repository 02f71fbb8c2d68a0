' Creates, removes and checks Windows Task Scheduler tasks that run this application again for a
' named item. Dodaj turns a start date, a time of day and a schedule type into a one-time, daily
' or weekly trigger. It then adds an action that starts the program from AppCore.CodeBaseFolder
' with the name in its arguments, and registers the task under a fixed prefix plus that name. Usun
' and Istnieje look the task up under the same prefix, so all three must build the name the same
' way. Failures come back as False instead of being thrown.
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Win32
Imports System.Security.Principal


Namespace VeltaZa
Public Class Scheduler

    ''' <summary>
    ''' typ selects the trigger kind, and interwal is read differently for each: as hours for the
    ''' one-time trigger, as a day count for the daily one, and as a comma list of day flags for the
    ''' weekly one. A typ that matches none leaves mechanizm a plain Object when it reaches
    ''' Triggers.Add.
    ''' </summary>
    Public Shared Function Dodaj(ByVal nazwa As String, ByVal typ As String, ByVal interwal As Object,
                    ByVal godzina As String, ByVal data As String,
                    Optional ByVal uzytkownik As String = Nothing, Optional ByVal haslo As String = Nothing)

        Try

            ' godzina is split on one separator into an hour part and a minute part. For example,
            ' parts 7 and 45 give 7 * 60 + 45 = 465 minutes. A missing part or non-numeric text
            ' throws into the Catch.
            Dim minutki = (CInt(Split(godzina, a.u.쮨쮰())(0)) * 60) + CInt(Split(godzina, a.u.쮨쮰())(1))

            Using td = New TaskService()

                Dim statek = td.NewTask()
                Dim mechanizm = New Object

                If typ = a.u.쭹쬶() Then

                    mechanizm = New TimeTrigger()
                    ' The start is the parsed date plus minutki, so a time of day already present
                    ' in data is added to, not replaced.
                    CallByName(mechanizm, a.u.쮨쮂(), CallType.Let, DateTime.Parse(data) + TimeSpan.FromMinutes(minutki))
                    ' Reads a sub-object from the trigger and sets a TimeSpan of interwal hours on
                    ' it. CDbl allows fractional hours here, while the text on the next line
                    ' rounds them with CInt.
                    CallByName(CallByName(mechanizm, a.u.쮨쭛(), CallType.Get), a.u.쮨쭨(), CallType.Let, TimeSpan.FromHours(CDbl(interwal)))
                    CallByName(mechanizm, a.u.쮣쭳(), CallType.Let, a.u.쮨쮩() & CInt(interwal) & a.u.쮨쮃())

                End If

                If typ = a.u.쮥쭮() Then

                    mechanizm = New DailyTrigger()
                    CallByName(mechanizm, a.u.쮨쮂(), CallType.Let, DateTime.Parse(data) + TimeSpan.FromMinutes(minutki))
                    ' CInt rounds by VB rules, so 2.5 becomes 2 and 3.5 becomes 4.
                    CallByName(mechanizm, a.u.쮨쭧(), CallType.Let, CInt(interwal))
                    CallByName(mechanizm, a.u.쮣쭳(), CallType.Let, a.u.쮨쮩() & CInt(interwal) & a.u.쮨쭼() & godzina)

                End If

                If typ = a.u.쭙쮖() Then

                    ' The Sunday set given to the constructor is overwritten just below, before
                    ' the chosen days are added.
                    mechanizm = New WeeklyTrigger(DaysOfTheWeek.Sunday, 1)
                    CallByName(mechanizm, a.u.쮨쮂(), CallType.Let, DateTime.Parse(data) + TimeSpan.FromMinutes(minutki))
                    ' interwal needs at least seven comma-separated items. Indexes 0 to 5 map to
                    ' Monday through Saturday and index 6 maps to Sunday. Fewer items throw
                    ' IndexOutOfRangeException into the Catch.
                    Dim dni As String() = CStr(interwal).Split(",")

                    CallByName(mechanizm, a.u.쮨쬾(), CallType.Let, New Object() {Nothing})

                    ' Each item is converted to Boolean by VB rules, so text such as True or a
                    ' nonzero number turns the day on. Adding the flags works like OR because each
                    ' day is added at most once.
                    If dni(6) Then
                        CallByName(mechanizm, a.u.쮨쬾(), CallType.Let, CallByName(mechanizm, a.u.쮨쬾(), CallType.Get) + DaysOfTheWeek.Sunday)
                    End If

                    If dni(0) Then
                        CallByName(mechanizm, a.u.쮨쬾(), CallType.Let, CallByName(mechanizm, a.u.쮨쬾(), CallType.Get) + DaysOfTheWeek.Monday)
                    End If

                    If dni(1) Then
                        CallByName(mechanizm, a.u.쮨쬾(), CallType.Let, CallByName(mechanizm, a.u.쮨쬾(), CallType.Get) + DaysOfTheWeek.Tuesday)
                    End If

                    If dni(2) Then
                        CallByName(mechanizm, a.u.쮨쬾(), CallType.Let, CallByName(mechanizm, a.u.쮨쬾(), CallType.Get) + DaysOfTheWeek.Wednesday)
                    End If

                    If dni(3) Then
                        CallByName(mechanizm, a.u.쮨쬾(), CallType.Let, CallByName(mechanizm, a.u.쮨쬾(), CallType.Get) + DaysOfTheWeek.Thursday)
                    End If

                    If dni(4) Then
                        CallByName(mechanizm, a.u.쮨쬾(), CallType.Let, CallByName(mechanizm, a.u.쮨쬾(), CallType.Get) + DaysOfTheWeek.Friday)
                    End If

                    If dni(5) Then
                        CallByName(mechanizm, a.u.쮨쬾(), CallType.Let, CallByName(mechanizm, a.u.쮨쬾(), CallType.Get) + DaysOfTheWeek.Saturday)
                    End If

                    CallByName(mechanizm, a.u.쮣쭳(), CallType.Let, a.u.쮨쮫() & godzina)

                End If

                statek.RegistrationInfo.Description = a.u.쮨쮔()

                ' Comparing a String to Nothing with = is also true for an empty string, so an
                ' empty user name takes the current-user path: highest run level and S4U logon,
                ' with no stored password.
                If uzytkownik = Nothing Then
                    statek.Principal.RunLevel = TaskRunLevel.Highest
                    statek.Principal.UserId = WindowsIdentity.GetCurrent.Name
                    statek.Principal.LogonType = TaskLogonType.S4U
                Else
                    statek.Principal.LogonType = TaskLogonType.Password
                End If

                statek.Triggers.Add(mechanizm)
                ' The program path comes from the local path of AppCore.CodeBaseFolder, and nazwa
                ' is placed between two fixed pieces of text as the argument.
                statek.Actions.Add(New ExecAction(a.u.쭡쭞() & New Uri(AppCore.CodeBaseFolder).LocalPath & a.u.쮨쮚(), a.u.쮨쮋() & nazwa & a.u.쭡쭞(), Nothing))

                If uzytkownik = Nothing Then
                    ' CreateOrUpdate overwrites a task of the same name, so calling Dodaj again
                    ' replaces the schedule instead of adding a second one.
                    td.RootFolder.RegisterTaskDefinition(a.u.쮨쭏() & nazwa, statek, TaskCreation.CreateOrUpdate, WindowsIdentity.GetCurrent.Name, Nothing, TaskLogonType.S4U, Nothing)
                Else
                    td.RootFolder.RegisterTaskDefinition(a.u.쮨쭏() & nazwa, statek, TaskCreation.CreateOrUpdate, uzytkownik, haslo, TaskLogonType.Password, Nothing)
                End If

            End Using

        Catch ex As Exception

            ' Only the exception message is logged; the caller just sees False.
            AppCore.WriteLog(a.u.쮨쭶() & ex.Message)

            Return False

        End Try

        Return True

    End Function


    ''' <summary>
    ''' Deletes the task registered under the same prefix Dodaj uses. The True argument makes a
    ''' missing task throw, so a missing task also yields False.
    ''' </summary>
    Public Shared Function Usun(ByVal nazwa As Object)

        Try

            Using td = New TaskService()
                td.RootFolder.DeleteTask(a.u.쮨쭏() & nazwa, True)
            End Using

        Catch
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Returns True only when the task can be read and has at least one trigger. A missing task or
    ''' any error in the lookup is swallowed and gives False, and the Object result always holds a
    ''' Boolean.
    ''' </summary>
    Public Shared Function Istnieje(ByVal nazwa As String) As Object

        Try

            Using td = New TaskService()

                If td.GetTask(a.u.쮨쭏() & nazwa).Definition.Triggers.Count > 0 Then
                    Return True
                End If
            End Using

        Catch ex As Exception

        End Try

        Return False

    End Function


End Class

End Namespace
