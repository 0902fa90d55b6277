' Tracks one construction site inside a single class. Blueprint loading routes each line by
' keyword to a validator that subtracts stock from the material inventory. Scheduling fills the
' worker task list, which the remaining-minutes and completion estimates then read. A monitoring
' check caches sensor readings and sets a risk flag that no member of the class clears.
' EvaluateProjectHealth combines that flag with the progress value and the inventory. The other
' public members are standalone helpers that report mostly through message boxes or console
' output.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class ConstructionSiteManager
    ''' <summary>
    ''' Holds a percentage that UpdateProjectMilestone keeps within 0 to 100 inclusive; starts at 0,
    ''' so EvaluateProjectHealth treats a fresh instance as under 30.
    ''' </summary>
    Private _constructionProgress As Double = 0.0
    Private _blueprintPath As String = String.Empty
    ''' <summary>
    ''' Keys are fixed at construction and never removed, only decremented, so the Values.Min call
    ''' in EvaluateProjectHealth always has entries to scan.
    ''' </summary>
    Private _materialInventory As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Grows on every ScheduleWorkerTasks call with no de-duplication, so calling it twice doubles
    ''' the tasks counted by the estimate methods.
    ''' </summary>
    Private _workerAssignments As List(Of WorkerTask)
    ''' <summary>
    ''' Latches to True inside IsRiskThresholdExceeded and is never set back to False, so after one
    ''' tripped check EvaluateProjectHealth reports CRITICAL for the life of the instance.
    ''' </summary>
    Private _riskDetected As Boolean = False
    ''' <summary>
    ''' Overwritten key by key on each monitoring check, so LogIncidentReport writes the most recent
    ''' reading of every sensor seen so far.
    ''' </summary>
    Private _sensorDataCache As Dictionary(Of String, Double)
    Private _projectStartDate As DateTime?

    ''' <summary>
    ''' A value type, so tasks taken out of the list are copies and changing their fields does not
    ''' alter the stored entries.
    ''' </summary>
    Private Structure WorkerTask
        Public Name As String
        Public TaskDescription As String
        Public StartTime As DateTime
        Public DurationMinutes As Integer
        Public AssignedWorkerID As Integer
    End Structure

    Public Sub New()
        InitializeData()
    End Sub

    ''' <summary>
    ''' The initial stock puts GlassPanels at exactly 100, the smallest value, so the WARNING case
    ''' in EvaluateProjectHealth cannot fire until some glass has been consumed.
    ''' </summary>
    Private Sub InitializeData()
        _materialInventory = New Dictionary(Of String, Integer) From {
        {"Concrete", 200},
        {"Bricks", 10000},
        {"SteelBars", 500},
        {"WoodPlanks", 300},
        {"GlassPanels", 100}
    }

        _workerAssignments = New List(Of WorkerTask)
        _sensorDataCache = New Dictionary(Of String, Double)
        _projectStartDate = Nothing
    End Sub
    Public Sub LoadBuildingBlueprint(filePath As String)
        ' The file is checked before _blueprintPath is set, so a failed load leaves the previous
        ' path and inventory untouched.
        If Not File.Exists(filePath) Then Throw New ArgumentException("Blueprint file not found.")

        _blueprintPath = filePath
        Dim lines = File.ReadAllLines(filePath)

        ' Keywords are tested in order Wall, Roof, Window, and only the first match is used: a
        ' line containing both Wall and Window is treated as a wall only. Lines with none of the
        ' keywords are ignored.
        For Each line In lines
            If line.Contains("Wall") Then
                ValidateWallPlacement(line)
            ElseIf line.Contains("Roof") Then
                ValidateRoofConstruction(line)
            ElseIf line.Contains("Window") Then
                ValidateWindowPlacement(line)
            End If
        Next

        MessageBox.Show("Blueprint loaded successfully.", "Success")
    End Sub

    Private Sub ValidateWallPlacement(wallData As String)
        ' Field 0 is treated as the label and fields 1 and 2 as width and height. A line with
        ' fewer than three fields is skipped silently, and a non-numeric field makes CDbl throw
        ' InvalidCastException, aborting the rest of the load.
        Dim parts = wallData.Split(","c)
        If parts.Length < 3 Then Exit Sub

        Dim width = CDbl(parts(1))
        Dim height = CDbl(parts(2))
        ' Concrete needed is one fifth of width times height; for Wall,10,3 that is 6, leaving 194
        ' of the initial 200.
        Dim area = width * height * 0.2

        If _materialInventory.ContainsKey("Concrete") AndAlso _materialInventory("Concrete") >= area Then
            ' The comparison uses the unrounded area, but the subtraction uses CInt, which rounds
            ' to nearest with ties to even: an area of 2.5 passes the check and subtracts only 2.
            _materialInventory("Concrete") -= CInt(area)
        Else
            MessageBox.Show($"Not enough Concrete for Wall of {width}x{height}. Need more materials!", "Material Shortage")
        End If
    End Sub

    Private Sub ValidateRoofConstruction(roofData As String)
        Dim parts = roofData.Split(","c)
        If parts.Length < 2 Then Exit Sub

        Dim area = CDbl(parts(1))
        ' Each square metre of roof needs half a plank, so Roof,40 takes 20 of the 300 initial
        ' WoodPlanks.
        Dim requiredPlanks = area * 0.5

        If _materialInventory.ContainsKey("WoodPlanks") AndAlso _materialInventory("WoodPlanks") >= requiredPlanks Then
            _materialInventory("WoodPlanks") -= CInt(requiredPlanks)
        Else
            MessageBox.Show($"Not enough WoodPlanks for Roof of {area}m².", "Material Shortage")
        End If
    End Sub

    Private Sub ValidateWindowPlacement(windowData As String)
        Dim parts = windowData.Split(","c)
        If parts.Length < 2 Then Exit Sub

        ' The second field is a window count taken as one glass panel per window; a fractional
        ' value is rounded by CInt before the stock check.
        Dim count = CInt(parts(1))

        If _materialInventory.ContainsKey("GlassPanels") AndAlso _materialInventory("GlassPanels") >= count Then
            _materialInventory("GlassPanels") -= count
        Else
            MessageBox.Show($"Not enough GlassPanels for {count} windows.", "Material Shortage")
        End If
    End Sub
    Public Sub ScheduleWorkerTasks()
        ' The generated tasks have worker IDs 1 through 10, and availability depends only on the
        ' ID being even. Each call therefore adds the tasks for workers 2, 4, 6, 8 and 10 and
        ' shows five unavailable messages.
        Dim tasks = GetScheduledTasks()

        For Each task In tasks
            If IsWorkerAvailable(task.AssignedWorkerID) Then
                _workerAssignments.Add(task)
                EnqueueReminder(task)
            Else
                MessageBox.Show($"Worker ID {task.AssignedWorkerID} is unavailable.", "Scheduling Error")
            End If
        Next
    End Sub

    Private Function IsWorkerAvailable(workerId As Integer) As Boolean
        ' Availability is purely a parity rule: even IDs are free and odd IDs are busy; the
        ' existing assignments are not consulted.
        Return workerId Mod 2 = 0
    End Function

    Private Function GetScheduledTasks() As List(Of WorkerTask)
        Dim list As New List(Of WorkerTask)

        ' Start times are offset from the moment of the call, so task i begins i hours after
        ' Date.Now. All ten tasks run 120 minutes.
        For i = 1 To 10
            Dim task As New WorkerTask With {
            .Name = $"Task{i}",
            .TaskDescription = $"Foundation Pouring - Section {i}",
            .StartTime = Date.Now.AddHours(i),
            .DurationMinutes = 120,
            .AssignedWorkerID = i
        }
            list.Add(task)
        Next

        Return list
    End Function

    Private Sub EnqueueReminder(task As WorkerTask)
        ' The reminder is timed 15 minutes before the start; it is only written to the console
        ' immediately, and nothing is queued or timed.
        Dim reminderTime As DateTime = task.StartTime.AddMinutes(-15)
        Dim reminderMessage As String = $"Reminder: Task '{task.Name}' starts at {task.StartTime.ToString("HH:mm")}."

        Console.WriteLine($"{reminderTime} - [Scheduled Reminder] {reminderMessage}")
    End Sub
    Public Sub RealTimeMonitoringCheck()
        Dim updates As Dictionary(Of String, Double) = GetLiveSensorData()

        ' All readings are cached before any threshold test, so an incident log written in this
        ' same call already includes the current round.
        For Each entry In updates
            _sensorDataCache(entry.Key) = entry.Value
        Next
        ' Any stops at the first sensor over its limit, and each of the three response steps runs
        ' once per call however many sensors exceed.
        If updates.Any(Function(entry) IsRiskThresholdExceeded(entry.Key, entry.Value)) Then
            StopAllMachines()
            InitiateEvacuationProtocol()
            LogIncidentReport()
        End If
    End Sub

    Private Function GetLiveSensorData() As Dictionary(Of String, Double)
        Dim data As New Dictionary(Of String, Double) From {
        {"Temperature", 25.5},
        {"Humidity", 60.0},
        {"Vibration", 0.4},
        {"CO2Level", 450.0},
        {"WindSpeed", 15.2},
        {"Voltage", 230.0}
    }

        SimulateInstability(data)
        Return data
    End Function

    ''' <summary>
    ''' Each reading is shifted by a uniform amount in [-5, 5). Temperature can reach at most 30.5,
    ''' WindSpeed 20.2 and CO2Level 455, all below their limits, so only Vibration (0.4 plus an
    ''' offset above 4.6) can trip a threshold.
    ''' </summary>
    Private Sub SimulateInstability(ByRef data As Dictionary(Of String, Double))
        Dim rand As New Random()
        ' The keys are copied to a list first so values can be reassigned inside the loop without
        ' invalidating a live key enumeration.
        For Each key In data.Keys.ToList()
            data(key) += (rand.NextDouble() * 2 - 1) * 5 ' Random instability
        Next
    End Sub

    Private Function IsRiskThresholdExceeded(sensor As String, value As Double) As Boolean
        ' Only four sensors have limits, and each limit is a strict greater-than; Humidity,
        ' Voltage and any other key fall through to False.
        Select Case sensor
            Case "Temperature"
                If value > 40.0 Then
                    _riskDetected = True
                    Return True
                End If
            Case "Vibration"
                If value > 5.0 Then
                    _riskDetected = True
                    Return True
                End If
            Case "CO2Level"
                If value > 800.0 Then
                    _riskDetected = True
                    Return True
                End If
            Case "WindSpeed"
                If value > 30.0 Then
                    _riskDetected = True
                    Return True
                End If
        End Select
        Return False
    End Function

    Private Sub StopAllMachines()
        MessageBox.Show("Stopping all active machinery...", "System Action")
        ' Thread.Sleep blocks the calling thread, so on a UI thread the form stays unresponsive
        ' between the two dialogs.
        Threading.Thread.Sleep(2000) ' Simulated delay
        MessageBox.Show("All machines stopped safely.", "Status")
    End Sub

    Private Sub InitiateEvacuationProtocol()
        MessageBox.Show("Broadcasting evacuation notice over PA system...", "Notification")
        Threading.Thread.Sleep(1000)
        MessageBox.Show("All personnel notified. Evacuation initiated.", "Status")
    End Sub

    Private Sub LogIncidentReport()
        ' The file name is stamped to the second, so two incidents logged within the same second
        ' target the same file, which StreamWriter overwrites.
        Dim logPath As String = "C:\Logs\IncidentReport_" & DateTime.Now.ToString("yyyyMMdd_HHmmss") & ".log"
        Using writer As New StreamWriter(logPath)
            writer.WriteLine("=== INCIDENT REPORT ===")
            writer.WriteLine("Date: " & DateTime.Now.ToString())
            writer.WriteLine("Detected Risks:")
            ' Every cached sensor is listed, not only the ones that exceeded a limit.
            For Each kvp In _sensorDataCache
                writer.WriteLine($"- {kvp.Key}: {kvp.Value}")
            Next
        End Using

        MessageBox.Show("Incident report saved to " & logPath, "Log Saved")
    End Sub
    Public Function CalculateTotalWorkingMinutesRemaining() As Integer
        Dim totalMinutes As Integer = 0

        For Each task In _workerAssignments
            ' Only tasks that have not yet started count; a task already in progress contributes
            ' nothing even if unfinished. Five future tasks give 5 × 120 = 600.
            If task.StartTime > DateTime.Now Then
                totalMinutes += task.DurationMinutes
            End If
        Next

        Return totalMinutes
    End Function

    Public Function GetProjectEstimatedCompletion() As DateTime?
        If _workerAssignments Is Nothing OrElse _workerAssignments.Count = 0 Then
            Return Nothing ' No tasks means we can't estimate completion
        End If

        ' The task with the latest start is chosen, and its end is returned; with the generated
        ' tasks that is worker 10 at 10 hours plus 120 minutes, so about 12 hours after
        ' scheduling.
        Dim latestTask = _workerAssignments.OrderByDescending(Function(t) t.StartTime).FirstOrDefault()
        Return latestTask.StartTime.AddMinutes(latestTask.DurationMinutes)
    End Function
    Public Function UpdateProjectMilestone(progressPercent As Double) As Boolean
        ' Both bounds are inclusive; NaN fails both comparisons and is rejected with False.
        If progressPercent >= 0 AndAlso progressPercent <= 100 Then
            _constructionProgress = progressPercent
            Return True
        End If
        Return False
    End Function
    Public Function EvaluateProjectHealth() As String
        If _riskDetected Then
            Return "CRITICAL"
        ElseIf _constructionProgress < 30 AndAlso _materialInventory.Values.Min() < 100 Then
            Return "WARNING"
        Else
            Return "STABLE"
        End If
    End Function

    Public Sub PredictStructureInstability()
        ' The grid has 100 random cells, each between 0 and 1000.
        Dim data = GenerateGridData(10, 10)
        Dim riskScore = AnalyzeLoadDistribution(data)

        ' A score below 0.7 means the largest cell exceeds 30% of the total. With 100 cells
        ' averaging about 500, the total is near 50000, so the typical score is about 0.98.
        If riskScore < 0.7 Then
            MessageBox.Show($"⚠️ Structural Instability Detected! Score: {riskScore:F2}", "Risk Alert", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            MessageBox.Show($"✅ Structure Stable. Score: {riskScore:F2}", "Status", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Function GenerateGridData(x As Integer, y As Integer) As Double(,)
        Dim rand As New Random()
        Dim grid(x - 1, y - 1) As Double
        For i = 0 To x - 1
            For j = 0 To y - 1
                grid(i, j) = Math.Round(rand.NextDouble() * 1000, 2)
            Next
        Next
        Return grid
    End Function

    Private Function AnalyzeLoadDistribution(grid As Double(,)) As Double
        Dim sum As Double = 0
        Dim max As Double = 0

        For Each val As Double In grid
            sum += val
            If val > max Then max = val
        Next

        ' The score is one minus the largest share of the total. A grid of equal values gives 1 −
        ' 1/n, and one loaded cell with the rest zero gives 0.
        Return 1 - (max / sum) ' Closer to 1 means better distribution
    End Function
    Public Async Function GetWeatherForecastAsync(date_ As DateTime, days As Integer) As Task(Of Dictionary(Of DateTime, String))
        Dim forecast As New Dictionary(Of DateTime, String)
        ' Each day is awaited in turn, so the total delay grows by about 100 ms per day; a days
        ' value of zero or less returns an empty dictionary.
        For i As Integer = 0 To days - 1
            Dim currentDate = date_.AddDays(i)
            Dim weather = Await GetWeatherForDateAsync(currentDate)
            forecast.Add(currentDate, weather)
        Next
        Return forecast
    End Function

    Private Async Function GetWeatherForDateAsync(date_ As DateTime) As Task(Of String)
        Await Task.Delay(100) ' Simulating API call delay
        ' The condition is a random pick from five labels and does not depend on the date passed
        ' in.
        Dim conditions As String() = {"Clear", "Rain", "Storm", "Fog", "Windy"}
        Dim index As Integer = New Random().Next(conditions.Length)
        Return conditions(index)
    End Function
    Public Sub UseDifferentLockTypes()
        Dim resourceLock = New Object()
    End Sub

    ''' <summary>
    ''' The graph is accessed late-bound, so its Keys, indexer and neighbor members Node and Item2
    ''' are resolved only at run time.
    ''' </summary>
    Private Function FindShortestPath(graph As Object, startNode As String, endNode As String) As List(Of String)
        Dim distances As New Dictionary(Of String, Integer)
        Dim previous As New Dictionary(Of String, String)
        Dim queue As Object = New Object()

        For Each node As Object In graph.Keys
            ' Distances start at 0 for the start node and Integer.MaxValue elsewhere.
            distances(node) = If(node = startNode, 0, Integer.MaxValue)
        Next

        While queue.Count > 0
            Dim current As Object = queue.Min
            queue.Remove(current)
            If current.Node = endNode Then Exit While

            For Each neighbor As Object In graph(current.Node)
                ' A neighbor's distance is lowered when reaching it through the current node costs
                ' less, and that node is recorded as its predecessor for ReconstructPath.
                If distances(current.Node) + neighbor.Item2 < distances(neighbor.Node) Then
                    distances(neighbor.Node) = distances(current.Node) + neighbor.Item2
                    previous(neighbor.Node) = current.Node
                End If
            Next
        End While

        Return ReconstructPath(previous, endNode)
    End Function

    ''' <summary>
    ''' Follows predecessors back from the end node, inserting each one at the front. With B→A and
    ''' C→B recorded, ending at C gives A, B, C; an end node with no predecessor yields a
    ''' one-element path.
    ''' </summary>
    Private Function ReconstructPath(previous As Dictionary(Of String, String), endNode As String) As List(Of String)
        Dim path As New List(Of String)
        Dim current As String = endNode
        While current IsNot Nothing
            path.Insert(0, current)
            current = If(previous.ContainsKey(current), previous(current), Nothing)
        End While
        Return path
    End Function
    Public Sub SimulateRepeatedMaintenancePrediction()
        Dim classifier As New List(Of MachineStats) From {
        New MachineStats With {.Vibration = 4.5, .Temperature = 80, .UsageHours = 120},
        New MachineStats With {.Vibration = 2.3, .Temperature = 50, .UsageHours = 40}
    }

        Dim predictions = MaintenancePredictor(classifier)

        For i = 0 To predictions.Count - 1
            Console.WriteLine($"Prediction for Entry {i + 1}: {If(predictions(i), "Failure Likely", "Safe")}")
        Next
    End Sub
    Public Class MachineStats
        Public Property Vibration As Double
        Public Property Temperature As Double
        Public Property UsageHours As Integer
    End Class

    ''' <summary>
    ''' Weights are 0.4 for vibration, 0.3 for temperature and 0.3 for hours, and a score must
    ''' exceed 100. The first sample scores 1.8 + 24 + 36 = 61.8 and the second 27.92, so both print
    ''' Safe.
    ''' </summary>
    Private Function MaintenancePredictor(data As List(Of MachineStats)) As List(Of Boolean)
        Dim results As New List(Of Boolean)
        For Each entry In data
            Dim score As Double = (entry.Vibration * 0.4) + (entry.Temperature * 0.3) + (entry.UsageHours * 0.3)
            results.Add(score > 100)
        Next
        Return results
    End Function
    Public Function ValidateConstructionCode(specifications As String) As Boolean
        ' Each pattern only has to match somewhere in the text. The stair pattern accepts
        ' two-digit angles from 10 to 39 followed by deg, and the door pattern accepts any number
        ' followed by m.
        Dim codeRequirements As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
        {"MinimumDoorWidth", "\b\d+(\.\d+)?\s*m\b"}, ' Like "0.9m"
        {"MaximumStairAngle", "\b[1-3][0-9]\s*deg\b"},
        {"WindowAreaRatio", "\b\d+(\.\d+)?\s*:\s*\d+(\.\d+)?\b"} ' Like "1:5"
    }

        ' Requirements are checked in insertion order, and only the first missing one is reported
        ' before returning False.
        For Each kvp In codeRequirements
            If Not Regex.IsMatch(specifications, kvp.Value) Then
                MessageBox.Show($"❌ Failed validation: Missing required '{kvp.Key}' specification.", "Validation Error")
                Return False
            End If
        Next

        MessageBox.Show("✅ Blueprint meets all building code requirements.", "Validation Success")
        Return True
    End Function
    Public Sub GroupMaterialsForBulkOrders(materials As Dictionary(Of String, Integer))
        Dim sortedItems = materials.OrderByDescending(Function(kvp) kvp.Value).ToList()
        Dim groups As List(Of List(Of String)) = GroupItems(sortedItems, 3)

        For i = 0 To groups.Count - 1
            Console.WriteLine($"Group {i + 1}: {String.Join(", ", groups(i))}")
        Next
    End Sub

    ''' <summary>
    ''' Items arrive largest first, and each goes to the group whose running total is smallest, with
    ''' ties going to the lowest index. The starting inventory gives: Bricks alone; then SteelBars
    ''' with GlassPanels; then WoodPlanks with Concrete.
    ''' </summary>
    Private Function GroupItems(sortedList As List(Of KeyValuePair(Of String, Integer)), numGroups As Integer) As List(Of List(Of String))
        Dim groups As New List(Of List(Of String))(numGroups)
        ' Tracks the running quantity per group, parallel to groups by index; fewer items than
        ' groups leaves some lists empty, and they print as empty groups.
        Dim sums As Integer() = New Integer(numGroups - 1) {}

        For i = 0 To numGroups - 1
            groups.Add(New List(Of String)())
        Next

        For Each item In sortedList
            Dim minIndex = Array.IndexOf(sums, sums.Min())
            groups(minIndex).Add(item.Key)
            sums(minIndex) += item.Value
        Next

        Return groups
    End Function
    Public Sub EvaluateWorkerFatigue(workerStats As List(Of WorkerRecord))
        For Each worker In workerStats
            Dim fatigueLevel As Integer = CalculateFatigue(worker.HoursWorked, worker.BreaksTaken)
            If fatigueLevel > 7 Then
                MessageBox.Show($"⚠️ Worker {worker.Name} shows high fatigue level: {fatigueLevel}/10", "Health Alert")
            Else
                Console.WriteLine($"Worker {worker.Name} fatigue level: {fatigueLevel}/10")
            End If
        Next
    End Sub

    Private Function CalculateFatigue(hoursWorked As Integer, breaksTaken As Integer) As Integer
        ' Fatigue is 1.2 per hour minus 0.5 per break, clamped to 1 through 10 and then rounded by
        ' CInt. Eight hours with two breaks gives 8.6, which rounds to 9 and triggers the alert;
        ' six hours with one break gives 6.7, which rounds to 7 and stays on the console.
        Return CInt(Math.Max(1, Math.Min(10, (hoursWorked * 1.2 - breaksTaken * 0.5)))) ' Simulated fatigue scale (1-10)
    End Function

    Public Class WorkerRecord
        Public Property Name As String
        Public Property HoursWorked As Integer
        Public Property BreaksTaken As Integer
    End Class
    Public Sub RenderARFoundationLayout(length As Integer, width As Integer)
        ' Simulate AR layer: produce a string representation of foundation layout
        Dim layout As Char(,) = CreateLayoutGrid(length, width)
        Dim arPreview As String = ConvertGridToString(layout)

        MessageBox.Show(arPreview, "AR Foundation Layout Preview")
    End Sub

    Friend Shared Function GetEmptyArguments() As Object()
        ' A new zero-length array is returned on every call.
        Return New Object() {}
    End Function

    Private Function CreateLayoutGrid(length As Integer, width As Integer) As Char(,)
        ' Rows follow length and columns follow width, so a length of 1 or 2 produces a grid made
        ' only of border characters.
        Dim grid(length - 1, width - 1) As Char
        For i = 0 To length - 1
            For j = 0 To width - 1
                ' Simulate the border with # and the interior with .
                grid(i, j) = If(i = 0 OrElse j = 0 OrElse i = length - 1 OrElse j = width - 1, "#", ".")
            Next
        Next
        Return grid
    End Function

    Private Function ConvertGridToString(grid As Char(,)) As String
        Dim sb As New Text.StringBuilder()
        ' Dimension 0 becomes lines and dimension 1 becomes characters within a line, with each
        ' line ending in a newline.
        For i = 0 To grid.GetLength(0) - 1
            For j = 0 To grid.GetLength(1) - 1
                sb.Append(grid(i, j))
            Next
            sb.AppendLine()
        Next
        Return sb.ToString()
    End Function
    Public Function PlanOptimalDeliveryRoute(locations As List(Of String)) As List(Of String)
        Dim allRoutes As New List(Of String)
        For Each location In locations
            allRoutes.AddRange(GetPossibleRoutes(location))
        Next
        ' Distinct keeps the first occurrence of each item in input order, so shared entries such
        ' as Basic PPE Kit appear once.
        Dim uniqueRoutes = allRoutes.Distinct().ToList()

        Return uniqueRoutes
    End Function

    Private Function GetPossibleRoutes(location As String) As List(Of String)
        ' Matching ignores case through ToLower, and any location not listed maps to Basic PPE
        ' Kit.
        Select Case location.ToLower()
            Case "concrete pouring"
                Return New List(Of String) From {"Hard Hat", "Gloves", "Steel-Toe Boots", "Eye Protection"}
            Case "welding"
                Return New List(Of String) From {"Welding Mask", "Fire Extinguisher", "Insulated Gloves", "Hearing Protection"}
            Case "roof installation"
                Return New List(Of String) From {"Harness", "Non-Slip Shoes", "Fall Arrest System", "Helmet"}
            Case Else
                Return New List(Of String) From {"Basic PPE Kit"}
        End Select
    End Function

    Private Class TupleComparer
        Public Function Compare(x As Object, y As Object) As Integer
            ' Orders by Item1 and breaks ties with Item2; both members are resolved late-bound on
            ' whatever objects are passed.
            Dim result As Integer = x.Item1.CompareTo(y.Item1)
            If result = 0 Then
                result = x.Item2.CompareTo(y.Item2)
            End If
            Return result
        End Function
    End Class
End Class
