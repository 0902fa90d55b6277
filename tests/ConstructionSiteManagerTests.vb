Imports Jn63Krt

Public Class ConstructionSiteManagerTests

    ''' <summary>
    ''' Console.Out is restored in Finally even if the action throws, so later tests write to the
    ''' real console.
    ''' </summary>
    Private Shared Function ConsoleOf(action As Action) As String
        Dim original = Console.Out
        Dim writer As New StringWriter()
        Console.SetOut(writer)
        Try
            action()
        Finally
            Console.SetOut(original)
        End Try
        Return writer.ToString()
    End Function

    <Test>
    Public Sub BlueprintTakesMaterialsAndReportsShortages()
        Dim blueprint = Path.GetTempFileName()
        ' The wall line has two figures after the name and the others one, matching the messages
        ' "Wall of 10x100", "Roof of 700m²", "150 windows" and the door.
        File.WriteAllLines(blueprint, {"Wall,10,100", "Roof,700", "Window,150", "Door,1"})
        Using dialogs As New Dialogs()
            Dim manager As New ConstructionSiteManager()
            Assert.AreEqual("STABLE", manager.EvaluateProjectHealth())
            manager.LoadBuildingBlueprint(blueprint)
            ' The wall takes all 200 units of concrete, so stock under 100 and no progress warn.
            Assert.AreEqual("WARNING", manager.EvaluateProjectHealth())
            ' On the first load only the roof and windows fall short; their shortages come first
            ' and the success message last.
            CollectionAssert.AreEqual({"Not enough WoodPlanks for Roof of 700m².", "Not enough GlassPanels for 150 windows.", "Blueprint loaded successfully."}, dialogs.Texts)
            manager.LoadBuildingBlueprint(blueprint)
            ' Index 3 is the first text of the second load: the first load used all 200 units of
            ' concrete, so now the wall falls short.
            Assert.AreEqual("Not enough Concrete for Wall of 10x100. Need more materials!", dialogs.Texts(3))
            Assert.IsTrue(manager.UpdateProjectMilestone(30))
            ' Progress of 30 lifts the WARNING that low stock with no progress gave, even though
            ' stock is still low.
            Assert.AreEqual("STABLE", manager.EvaluateProjectHealth())
            ' A file that does not exist raises ArgumentException.
            Assert.Throws(Of ArgumentException)(Sub() manager.LoadBuildingBlueprint(blueprint & ".missing"))
        End Using
    End Sub

    <Test>
    Public Sub ReadmeExampleSchedulesEvenWorkers()
        Using dialogs As New Dialogs()
            Dim manager As New ConstructionSiteManager()
            ' No completion estimate exists until the tasks have been scheduled.
            Assert.IsNull(manager.GetProjectEstimatedCompletion())
            Dim reminders = ConsoleOf(AddressOf manager.ScheduleWorkerTasks)
            Assert.AreEqual(600, manager.CalculateTotalWorkingMinutesRemaining())
            Assert.AreEqual("STABLE", manager.EvaluateProjectHealth())
            ' The odd worker IDs 1, 3, 5, 7 and 9 are reported unavailable, one dialog each, in
            ' that order.
            CollectionAssert.AreEqual({1, 3, 5, 7, 9}.Select(Function(id) $"Worker ID {id} is unavailable."), dialogs.Texts)
            StringAssert.Contains("Reminder: Task 'Task10' starts at", reminders)
            ' Splitting on line feeds counts the reminder lines; with RemoveEmptyEntries the
            ' trailing newline adds no entry, giving 5.
            Assert.AreEqual(5, reminders.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length)
            Dim completion = manager.GetProjectEstimatedCompletion().Value
            ' The estimate is about 12 hours from now; one minute of tolerance absorbs the time
            ' the scheduling took.
            Assert.That(Math.Abs((completion - Now.AddHours(12)).TotalMinutes) < 1)
        End Using
    End Sub

    <Test>
    Public Sub MilestoneTakesZeroToHundredOnly()
        Dim manager As New ConstructionSiteManager()
        Assert.IsTrue(manager.UpdateProjectMilestone(0))
        Assert.IsTrue(manager.UpdateProjectMilestone(100))
        ' Both ends, 0 and 100, are accepted; anything just outside them, and NaN, is refused with
        ' False.
        Assert.IsFalse(manager.UpdateProjectMilestone(-0.1))
        Assert.IsFalse(manager.UpdateProjectMilestone(100.1))
        Assert.IsFalse(manager.UpdateProjectMilestone(Double.NaN))
    End Sub

    <Test>
    Public Sub MonitoringStopsEvacuatesAndLogsWhenALimitIsCrossed()
        Using dialogs As New Dialogs()
            Dim manager As New ConstructionSiteManager()
            ' Only the vibration can cross its limit, in about one check in 25.
            For check = 1 To 1000
                manager.RealTimeMonitoringCheck()
                ' Stops at the first CRITICAL, so the dialogs hold only the texts of that one
                ' incident.
                If manager.EvaluateProjectHealth() = "CRITICAL" Then Exit For
                Threading.Thread.Sleep(2)
            Next
            Assert.AreEqual("CRITICAL", manager.EvaluateProjectHealth())
            CollectionAssert.AreEqual({"Stopping all active machinery...", "All machines stopped safely.",
                "Broadcasting evacuation notice over PA system...", "All personnel notified. Evacuation initiated."}, dialogs.Texts.Take(4))
            ' The fifth text names the saved report; stripping its prefix leaves the file path.
            Dim report = dialogs.Texts(4).Replace("Incident report saved to ", "")
            Dim lines = File.ReadAllLines(report)
            Assert.AreEqual("=== INCIDENT REPORT ===", lines(0))
            ' The report is nine lines long; the file is deleted once checked.
            Assert.AreEqual(9, lines.Length)
            File.Delete(report)
        End Using
    End Sub

    <Test>
    Public Sub StructureOfEvenLoadIsStable()
        Using dialogs As New Dialogs()
            Call New ConstructionSiteManager().PredictStructureInstability()
            StringAssert.StartsWith("✅ Structure Stable. Score: 0.9", dialogs.Last)
        End Using
    End Sub

    <Test>
    Public Sub ForecastGivesOneOfFiveConditionsADay()
        Dim manager As New ConstructionSiteManager()
        ' Result blocks until the forecast task finishes.
        Dim forecast = manager.GetWeatherForecastAsync(#2026-12-01#, 3).Result
        ' One entry per day from the start date, for as many days as asked, in date order.
        CollectionAssert.AreEqual({#2026-12-01#, #2026-12-02#, #2026-12-03#}, forecast.Keys)
        Assert.That(forecast.Values.All(Function(weather) {"Clear", "Rain", "Storm", "Fog", "Windy"}.Contains(weather)))
        ' Zero days gives an empty forecast.
        Assert.AreEqual(0, manager.GetWeatherForecastAsync(#2026-12-01#, 0).Result.Count)
    End Sub

    <Test>
    Public Sub MaintenancePredictionsAreSafe()
        Dim output = ConsoleOf(AddressOf New ConstructionSiteManager().SimulateRepeatedMaintenancePrediction)
        StringAssert.Contains("Prediction for Entry 1: Safe", output)
        StringAssert.Contains("Prediction for Entry 2: Safe", output)
    End Sub

    <Test>
    Public Sub ConstructionCodeNeedsEveryRequirement()
        Using dialogs As New Dialogs()
            Dim manager As New ConstructionSiteManager()
            Assert.IsTrue(manager.ValidateConstructionCode("Door 0.9m wide, stairs at 35 deg, windows 1:5"))
            Assert.IsFalse(manager.ValidateConstructionCode("Door 0.9m wide, stairs at 45 deg, windows 1:5"))
            ' The failure message names the requirement that failed, here the stair angle of 45.
            StringAssert.Contains("'MaximumStairAngle'", dialogs.Last)
            Assert.IsFalse(manager.ValidateConstructionCode("windows 1:5"))
            ' With both the door and the stairs missing, the message shown last names the door
            ' requirement.
            StringAssert.Contains("'MinimumDoorWidth'", dialogs.Last)
        End Using
    End Sub

    <Test>
    Public Sub BulkOrdersAreBalancedOverThreeGroups()
        Dim materials As New Dictionary(Of String, Integer) From {{"Concrete", 200}, {"Bricks", 500}, {"Steel", 100}, {"Wood", 300}}
        Dim output = ConsoleOf(Sub() Call New ConstructionSiteManager().GroupMaterialsForBulkOrders(materials))
        ' The totals come out at 500, 300 and 300 (Concrete 200 plus Steel 100); each line is one
        ' group, joined with bars for the comparison.
        Assert.AreEqual("Group 1: Bricks|Group 2: Wood|Group 3: Concrete, Steel", output.Trim().Replace(Environment.NewLine, "|"))
    End Sub

    <Test>
    Public Sub TiredWorkersRaiseAnAlert()
        Using dialogs As New Dialogs()
            Dim workers As New List(Of ConstructionSiteManager.WorkerRecord) From {
                New ConstructionSiteManager.WorkerRecord With {.Name = "Ana", .HoursWorked = 8, .BreaksTaken = 2},
                New ConstructionSiteManager.WorkerRecord With {.Name = "Ben", .HoursWorked = 2, .BreaksTaken = 0}}
            Dim output = ConsoleOf(Sub() Call New ConstructionSiteManager().EvaluateWorkerFatigue(workers))
            ' Only Ana's level of 9, from 8 hours with 2 breaks, raises a dialog; Ben's level of 2
            ' goes to the console only.
            CollectionAssert.AreEqual({"⚠️ Worker Ana shows high fatigue level: 9/10"}, dialogs.Texts)
            StringAssert.Contains("Worker Ben fatigue level: 2/10", output)
        End Using
    End Sub

    <Test>
    Public Sub FoundationLayoutHasABorder()
        Using dialogs As New Dialogs()
            Call New ConstructionSiteManager().RenderARFoundationLayout(3, 4)
            ' Three rows of four characters, with only the inner row open; the trailing bar comes
            ' from the newline after the last row.
            Assert.AreEqual("####|#..#|####|", dialogs.Last.Replace(Environment.NewLine, "|"))
        End Using
    End Sub

    <Test>
    Public Sub DeliveryRouteListsEachItemOnce()
        Dim route = New ConstructionSiteManager().PlanOptimalDeliveryRoute(New List(Of String) From {"WELDING", "Painting", "Cleaning"})
        ' The task names match whatever their case ("WELDING"), and an item needed by several
        ' tasks is listed once.
        CollectionAssert.AreEqual({"Welding Mask", "Fire Extinguisher", "Insulated Gloves", "Hearing Protection", "Basic PPE Kit"}, route)
    End Sub

End Class
