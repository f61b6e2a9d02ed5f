' Runs each job as Excel runs the add-in: register it, let a new Excel stand-in load it, set the
' ribbon controls and click.
Imports System.Drawing
Imports System.IO
Imports AddinExpress.MSO
Imports UFManager
Imports Xunit

Public Class AddinModuleTests

    Private App As Excel.Application
    Private Controls As List(Of ADXRibbonControl)

    ''' <summary>
    ''' Loads the add-in in a new Excel stand-in, types the counts into the ribbon and builds the
    ''' input sheet.
    ''' </summary>
    Private Function Start(ByVal Jogadores As Integer, ByVal Alternativas As Integer, ByVal Criterios As Integer) As Excel.Worksheet
        AddinModule.AddinRegister(GetType(AddinModule))
        App = New Excel.Application
        Controls = AddinModule.CurrentInstance.GetContainer().Components.OfType(Of ADXRibbonControl)().ToList()
        Dim EditBoxes = Controls.OfType(Of ADXRibbonEditBox)().ToList()
        EditBoxes(0).Text = Jogadores
        EditBoxes(1).Text = Alternativas
        EditBoxes(2).Text = Criterios
        Click("Criar matriz e vetores")
        Return App.ActiveSheet
    End Function

    ''' <summary>
    ''' Types one row of scores per alternative, then one per player, as the first button laid out.
    ''' </summary>
    Private Sub Fill(ByVal Sheet As Excel.Worksheet, ByVal ParamArray Rows As Object()())
        Dim Alternativas As Integer = Sheet.Range("A2").Value
        For Row As Integer = 0 To Rows.Length - 1
            For Column As Integer = 0 To Rows(Row).Length - 1
                Sheet.Cells(If(Row < Alternativas, 5 + Row, 6 + Row), 3 + Column) = Rows(Row)(Column)
            Next
        Next
    End Sub

    Private Sub Click(ByVal Caption As String)
        Controls.OfType(Of ADXRibbonButton)().First(Function(Button) Button.Caption = Caption).Click()
    End Sub

    Private Function Solve(ByVal Metodo As String) As Excel.Worksheet
        Controls.OfType(Of ADXRibbonComboBox)().First().Text = Metodo
        Click("Criar e solucionar jogo")
        Return App.ActiveSheet
    End Function

    <Fact()>
    Public Sub RegisteredAddinLoadsInNewExcelUntilUnregistered()
        AddinModule.AddinRegister(GetType(AddinModule))
        Dim Loaded As New Excel.Application
        Assert.Same(Loaded, AddinModule.CurrentInstance.ExcelApp)
        Dim Buttons = AddinModule.CurrentInstance.GetContainer().Components.OfType(Of ADXRibbonButton)()
        Assert.Equal(3, Buttons.Count(Function(Button) TypeOf Button.Glyph Is Image))

        AddinModule.AddinUnregister(GetType(AddinModule))
        Dim NotLoaded As New Excel.Application
        Assert.NotSame(NotLoaded, AddinModule.CurrentInstance.ExcelApp)
    End Sub

    <Fact()>
    Public Sub CriarMatrizVetoresLaysOutTheInputSheetAndReplacesIt()
        Dim Sheet As Excel.Worksheet = Start(2, 3, 2)

        Assert.Equal("Matriz e vetores", Sheet.Name)
        Assert.Equal(New Object() {2, 3, 2}, {Sheet.Range("A1").Value, Sheet.Range("A2").Value, Sheet.Range("A3").Value})
        Assert.Equal(New Object() {"Critério 1", "Critério 2"}, {Sheet.Range("C4").Value, Sheet.Range("D4").Value})
        Assert.Equal(New Object() {"Alternativa 1", "Alternativa 2", "Alternativa 3", Nothing, "Jogador 1", "Jogador 2"},
                     {Sheet.Range("B5").Value, Sheet.Range("B6").Value, Sheet.Range("B7").Value, Sheet.Range("B8").Value, Sheet.Range("B9").Value, Sheet.Range("B10").Value})
        ' B4:D10 is open for typing except the blank row 8.
        Assert.Equal(New Object() {False, False, False, True, True, True, True},
                     {Sheet.Range("B4").Locked, Sheet.Range("D7").Locked, Sheet.Range("D10").Locked, Sheet.Range("C8").Locked, Sheet.Range("E4").Locked, Sheet.Range("B11").Locked, Sheet.Range("A4").Locked})
        Assert.True(Sheet.ProtectContents)

        Click("Criar matriz e vetores")
        Assert.Equal(2, App.ActiveWorkbook.Worksheets.Count)
        Assert.NotSame(Sheet, App.ActiveSheet)
        Assert.Equal("Matriz e vetores", App.ActiveSheet.Name)
    End Sub

    <Fact()>
    Public Sub PhiUTodimSolvesEveryCombinationOrOnlyConsensus()
        ' Player 1 weighs only criterion 1, whose column 0, 1, 2 normalises to 0, 1/3, 2/3;
        ' player 2 weighs only criterion 2, its mirror. A gain of 1/3 is 1 - 1000^(-1/3) = 0.9 and
        ' of 2/3 is 0.99; a loss counts 2.25 times; phi = (sum + 2.25) / 3.25.
        Fill(Start(2, 3, 2), {0, 2}, {1, 1}, {2, 0}, {1, 0}, {0, 1})
        Dim Phi As Double(,) = {{2.25 / 3.25, 0.225 / 3.25, 0.0225 / 3.25},
                                {3.15 / 3.25, 2.25 / 3.25, 0.225 / 3.25},
                                {3.24 / 3.25, 3.15 / 3.25, 2.25 / 3.25}}
        Dim Mean As Double() = {(Phi(0, 0) + Phi(0, 1) + Phi(0, 2)) / 3, (Phi(1, 0) + Phi(1, 1) + Phi(1, 2)) / 3, (Phi(2, 0) + Phi(2, 1) + Phi(2, 2)) / 3}
        ' For choices (a, b), player 1's degree is phi(a against b) times b's mean; player 2's is
        ' the same read on the mirror.
        Dim Degree = Function(a As Integer, b As Integer) {Phi(a, b) * Mean(b), Phi(2 - a, 2 - b) * Mean(2 - b)}

        Dim Jogo As Excel.Worksheet = Solve("Phi UTODIM")
        Assert.Equal("Jogo", Jogo.Name)
        Assert.Equal(New Object() {"Jogador 1", "Jogador 2"}, {Jogo.Range("D4").Value, Jogo.Range("E4").Value})
        For Row As Integer = 0 To 8
            Dim a As Integer = Row Mod 3, b As Integer = Row \ 3
            Assert.Equal(New Object() {a + 1, b + 1}, {Jogo.Cells(5 + Row, 2).Value, Jogo.Cells(5 + Row, 3).Value})
            Assert.Equal(Degree(a, b)(0), Jogo.Cells(5 + Row, 4).Value, 12)
            Assert.Equal(Degree(a, b)(1), Jogo.Cells(5 + Row, 5).Value, 12)
        Next
        ' (2, 2) has the highest geometric mean, 9/13 * Mean(1) for both players.
        Dim Best As Double = Degree(1, 1)(0)
        Assert.Equal(Best, Degree(1, 1)(1), 12)
        Assert.Equal(New Object() {"Solução 1", 2, 2, "Pagamentos"}, {Jogo.Range("G5").Value, Jogo.Range("H5").Value, Jogo.Range("I5").Value, Jogo.Range("K5").Value})
        Assert.Equal(Best, Jogo.Range("L5").Value, 12)
        Assert.Equal(Best, Jogo.Range("M5").Value, 12)
        Assert.Equal(Best, Jogo.Range("O5").Value, 12)
        Assert.Equal(Best * Math.Sqrt(2), Jogo.Range("Q5").Value, 12)
        Assert.Equal(1.0, Jogo.Range("R5").Value, 12)
        Assert.Equal(1 + Best * Math.Sqrt(2), Jogo.Range("T5").Value, 12)
        Assert.Null(Jogo.Range("G6").Value)

        ' Consensus: one row per alternative, every player on the same one; the sheet is replaced.
        Controls.OfType(Of ADXRibbonCheckBox)().First().Pressed = True
        Jogo = Solve("Phi UTODIM")
        Assert.Equal(3, App.ActiveWorkbook.Worksheets.Count)
        For Row As Integer = 0 To 2
            Assert.Equal(New Object() {Row + 1, Row + 1}, {Jogo.Cells(5 + Row, 2).Value, Jogo.Cells(5 + Row, 3).Value})
            Assert.Equal(Degree(Row, Row)(0), Jogo.Cells(5 + Row, 4).Value, 12)
        Next
        Assert.Null(Jogo.Range("B8").Value)
    End Sub

    <Fact()>
    Public Sub PhiOriginalScalesTheCosineByTheLengthRatio()
        ' Alternative 2 is twice alternative 1, (6,8) against (3,4), and is the ideal row: phi is
        ' 0.5 between the two, 1 against itself. For choices (a, b) a degree is phi(b against a)
        ' times phi(b against the ideal).
        Fill(Start(2, 2, 2), {3, 4}, {6, 8}, {1, 1}, {1, 1})
        Dim Jogo As Excel.Worksheet = Solve("Phi original")
        Dim Expected As Double() = {1 * 0.5, 0.5 * 0.5, 0.5 * 1, 1 * 1}
        For Row As Integer = 0 To 3
            Assert.Equal(Expected(Row), Jogo.Cells(5 + Row, 4).Value, 12)
            Assert.Equal(Expected(Row), Jogo.Cells(5 + Row, 5).Value, 12)
        Next
        Assert.Equal(New Object() {2, 2}, {Jogo.Range("H5").Value, Jogo.Range("I5").Value})
    End Sub

    <Fact()>
    Public Sub MoreRowsThanExcelHoldsSwitchesToConsensus()
        Start(7, 10, 1)
        ' The add-in's message box is answered as a user would, with Return.
        Dim Answer As Process = Process.Start("xdotool", "search --sync --name ^UFManager$ key Return")
        Try
            Dim Jogo As Excel.Worksheet = Solve("Phi UTODIM")
            Assert.True(Controls.OfType(Of ADXRibbonCheckBox)().First().Pressed)
            Assert.Equal(10, Jogo.Range("B14").Value)
            Assert.Equal(10, Jogo.Range("H14").Value)
            Assert.Null(Jogo.Range("B15").Value)
        Finally
            If Not Answer.HasExited Then Answer.Kill()
        End Try
    End Sub

    <Fact()>
    Public Sub BlankCriterionColumnFindsNoSolution()
        Fill(Start(2, 3, 2), {1, Nothing}, {2, Nothing}, {3, Nothing}, {0.5, 0.5}, {0.5, 0.5})
        Dim Jogo As Excel.Worksheet = Solve("Phi UTODIM")
        Assert.Equal("Não foram encontrados equilíbrios/soluções.", Jogo.Range("F4").Value)
        Assert.Null(Jogo.Range("G5").Value)
    End Sub

    <Fact()>
    Public Sub FailedClickHandsAlertsStatusBarAndScreenBackToExcel()
        Start(2, 3, 2)
        ' A blank box fails after the old input sheet is gone; solving then finds no input sheet.
        Controls.OfType(Of ADXRibbonEditBox)().First().Text = ""
        Assert.Throws(Of InvalidCastException)(Sub() Click("Criar matriz e vetores"))
        Assert.Equal(New Object() {True, False, True}, {App.DisplayAlerts, App.StatusBar, App.ScreenUpdating})
        Assert.ThrowsAny(Of Exception)(Sub() Solve("Phi UTODIM"))
        Assert.Equal(New Object() {True, False, True}, {App.DisplayAlerts, App.StatusBar, App.ScreenUpdating})
    End Sub

    <Fact()>
    Public Sub SobreFollowsTheAboutLinkInNewWindow()
        Start(2, 2, 1)
        Dim Output As New StringWriter, Before As TextWriter = Console.Out
        Console.SetOut(Output)
        Try
            Click("Sobre o UFManager versão acadêmica")
        Finally
            Console.SetOut(Before)
        End Try
        Assert.Contains("Hyperlink followed: http://software.example/ufmanager/, new window: True", Output.ToString())
    End Sub

End Class
