' Does Excel's part for the add-in: registers it, starts the Excel stand-in that loads it, fills the
' ribbon boxes, clicks the buttons, and prints the sheets.
' Usage: Example.exe JOGADORES ALTERNATIVAS CRITERIOS METODO ARQUIVO [consenso]
Imports System.Globalization
Imports System.IO
Imports UFManager

Module Program

    Function Main(ByVal Args As String()) As Integer
        If Args.Length < 5 Then
            Console.Error.WriteLine("Usage: Example.exe JOGADORES ALTERNATIVAS CRITERIOS METODO ARQUIVO [consenso]")
            Return 2
        End If

        AddinModule.AddinRegister(GetType(AddinModule))
        Dim App As New Excel.Application
        Dim Controls = AddinModule.CurrentInstance.GetContainer().Components.OfType(Of ADXRibbonControl)().ToList()

        Dim EditBoxes = Controls.OfType(Of ADXRibbonEditBox)().ToList()
        For Index As Integer = 0 To 2
            EditBoxes(Index).Text = Args(Index)
        Next
        Controls.OfType(Of ADXRibbonComboBox)().First().Text = Args(3)
        Controls.OfType(Of ADXRibbonCheckBox)().First().Pressed = Args.Length > 5 AndAlso Args(5) = "consenso"

        Click(Controls, "Criar matriz e vetores")
        Print(App.ActiveSheet)

        Dim Alternativas As Integer = CInt(Args(1))
        Dim Sheet As Excel.Worksheet = App.ActiveSheet
        Dim Lines As String() = File.ReadAllLines(Args(4))
        For Line As Integer = 0 To Lines.Length - 1
            ' Alternatives fill rows 5 to 4+A, and players start at 6+A, after the blank row.
            Dim Row As Integer = If(Line < Alternativas, 5 + Line, 6 + Line)
            Dim Fields As String() = Lines(Line).Split(","c)
            For Field As Integer = 0 To Fields.Length - 1
                If Fields(Field).Trim() <> "" Then
                    Sheet.Cells(Row, 3 + Field) = Double.Parse(Fields(Field), CultureInfo.InvariantCulture)
                End If
            Next
        Next

        Click(Controls, "Criar e solucionar jogo")
        Print(App.ActiveSheet)

        Click(Controls, "Sobre o UFManager versão acadêmica")
        Return 0
    End Function

    Private Sub Click(ByVal Controls As List(Of ADXRibbonControl), ByVal Caption As String)
        Controls.OfType(Of ADXRibbonButton)().First(Function(Button) Button.Caption = Caption).Click()
    End Sub

    Private Sub Print(ByVal Sheet As Excel.Worksheet)
        Console.WriteLine("== " & Sheet.Name & " ==")
        Console.WriteLine(Sheet.ToString())
    End Sub

End Module
