' Adds ribbon commands to Excel through an Add-in Express module that registers itself with COM.
' One button builds a protected "Matriz e vetores" sheet with labelled input cells for
' alternatives, criteria and players. A second button reads that sheet back, turns it into
' pairwise phi values and per-player grades for every combination of choices, and writes the
' combinations, grades and best-scoring solutions to a new "Jogo" sheet. The two sheet handlers
' are linked only through hidden counts in cells A1 to A3, so the matrix sheet must be built and
' filled before solving. Both handlers silence Excel while they work and hand control back in a
' Finally block.
Imports System.Runtime.InteropServices
Imports AddinExpress.MSO

''' <summary>
''' The Guid and ProgId are the COM identity under which the host finds this add-in, so changing
''' either one makes it register as a different add-in.
''' </summary>
<Guid("6A2AE7DB-E135-425C-AC33-80C6C9153044"), _
 ProgId("UFManager.AddinModule")> _
Public Class AddinModule

#Region " COM Registration "

    ''' <summary>
    ''' COM registration calls this method when the assembly is registered, passing the type being
    ''' registered, and the work is delegated to ADXAddinModule.ADXRegister.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub AddinRegister(ByVal t As Type)
        Call ADXAddinModule.ADXRegister(t)
    End Sub

    ''' <summary>
    ''' This is the counterpart of AddinRegister. It runs when the assembly is unregistered and
    ''' delegates to ADXAddinModule.ADXUnregister.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub AddinUnregister(ByVal t As Type)
        Call ADXAddinModule.ADXUnregister(t)
    End Sub

    ''' <summary>
    ''' Adds nothing to the base behaviour. Any extra control cleanup would go after the base call.
    ''' </summary>
    Public Overrides Sub UninstallControls()
        MyBase.UninstallControls()
    End Sub

    ''' <summary>
    ''' Shadows the base property so callers get a typed AddinModule. CType throws
    ''' InvalidCastException if the current instance is of another type.
    ''' </summary>
    Public Shared Shadows ReadOnly Property CurrentInstance() As AddinModule
        Get
            Return CType(ADXAddinModule.CurrentInstance, AddinModule)
        End Get
    End Property

    ''' <summary>
    ''' Each handler below reaches Excel only through this cast of HostApplication.
    ''' </summary>
    Public ReadOnly Property ExcelApp() As Excel._Application
        Get
            Return CType(Me.HostApplication, Excel._Application)
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Both sheet handlers assign this before building the version label they write on their sheet.
    ''' </summary>
    Public Versao As String

    ''' <summary>
    ''' Removes any previous "Matriz e vetores" sheet, reads the three counts from the ribbon boxes,
    ''' then lays out an input grid. Row 4 holds criterion headers, the next rows hold alternatives,
    ''' one blank separator row follows, and player rows come last. Only the value cells stay
    ''' editable once the sheet is protected.
    ''' </summary>
    Private Sub CriarMatrizVetores_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles CriarMatrizVetores.OnClick

        ' Set before the B2 label is built, because the label text includes it.
        Versao = "1.0.2"

        ' Avisando a pessoa para ter paciência
        Me.ExcelApp.DisplayAlerts = False
        ' Setting StatusBar to False in the Finally block gives the status bar back to Excel's own
        ' messages.
        Me.ExcelApp.StatusBar = "Por favor, aguarde..."
        Me.ExcelApp.ScreenUpdating = False
        ' The Finally below hands alerts, status bar and screen back to Excel on any exit.
        Try

        ' Excluir a planilha "Matriz e vetores" se já existir
        Dim xlSheets As Excel.Sheets
        ' Goes through ActiveWorkbook, so a workbook must be open when the button is pressed.
        xlSheets = Me.ExcelApp.ActiveWorkbook.Worksheets
        Dim ContPlanilha, ContCriterios, ContPasso As Integer

        ' Deleting inside the index loop is harmless because Exit For leaves right after the
        ' delete. With DisplayAlerts off, Excel does not ask for confirmation.
        For ContPlanilha = 1 To xlSheets.Count
            If xlSheets(ContPlanilha).Name = "Matriz e vetores" Then
                xlSheets(ContPlanilha).Delete()
                Exit For
            End If
        Next

        ' Verificando os parâmetros e arrumando as variáveis
        Dim Jogadores As Integer = CInt(Me.Jogadores.Text)
        ' CInt throws on text that is not numeric. The Finally block still restores the Excel
        ' settings when that happens.
        Dim Alternativas As Integer = CInt(Me.Alternativas.Text)
        Dim Criterios As Integer = CInt(Me.Criterios.Text)

        ' Criando a nova planilha
        Dim xlPlanilha As Excel.Worksheet
        ' Worksheets.Add inserts the new sheet and makes it the active sheet.
        xlPlanilha = Me.ExcelApp.ActiveWorkbook.Worksheets.Add

        ' CriarResolverJogo_OnClick selects the sheet by this exact name, so the two strings must
        ' stay identical.
        xlPlanilha.Name = "Matriz e vetores"

        ' Determinando <range> que quero "desproteger"
        xlPlanilha.Range(xlPlanilha.Cells(4, 2), xlPlanilha.Cells(4 + Alternativas + Jogadores + 1, 2 + Criterios)).Locked = False
        ' The line above unlocks the whole block from B4 to row 4+A+J+1 and column 2+C. This line
        ' re-locks the separator row 5+A. Example with A=3, C=2, J=2: B4:D10 is unlocked and B8:D8
        ' is locked again. Player rows 9 and 10 and alternative rows 5 to 7 stay editable.
        xlPlanilha.Range(xlPlanilha.Cells(4 + Alternativas + 1, 2), xlPlanilha.Cells(4 + Alternativas + 1, 2 + Criterios)).Locked = True

        ' Rótulos de identificação
        xlPlanilha.Range("B2").Value = "UFManager, versão acadêmica " & Versao & " (criado em " & Now & ")"
        ' A1 to A3 are the only link to the solve handler, which reads its dimensions from these
        ' cells rather than from the ribbon boxes.
        xlPlanilha.Range("A1").Value = Jogadores
        xlPlanilha.Range("A2").Value = Alternativas
        xlPlanilha.Range("A3").Value = Criterios

        ' Área de rótulos
        xlPlanilha.Range("A1").Font.Color = RGB(255, 255, 255)
        ' White font hides the counts from view, but code can still read them.
        xlPlanilha.Range("A2").Font.Color = RGB(255, 255, 255)
        xlPlanilha.Range("A3").Font.Color = RGB(255, 255, 255)

        ' Alternativas
        For ContPasso = 1 To Alternativas
            ' Alternative i goes to row 4+i in column B, so with A=3 the labels fill B5:B7.
            xlPlanilha.Cells(ContPasso + 4, 2).Value = "Alternativa " & ContPasso
        Next

        ' Critérios
        For ContCriterios = 1 To Criterios
            ' Criterion c goes to row 4 in column 2+c, so the value columns start at C.
            xlPlanilha.Cells(4, ContCriterios + 2).Value = "Critério " & ContCriterios
        Next

        ' Jogadores
        For ContPasso = 1 To Jogadores
            ' Player p goes to row 5+A+p. This leaves row 5+A empty as the locked separator, and
            ' the solve handler reads player p from row 6+A+(p-1).
            xlPlanilha.Cells(ContPasso + 4 + Alternativas + 1, 2).Value = "Jogador " & ContPasso
        Next

        ' Protegendo a planilha
        xlPlanilha.Protect("8sdsjkfs89dsjh__9sd8**jsdf")

        ' Selecionando a planilha
        Me.ExcelApp.ActiveWorkbook.Worksheets("Matriz e vetores").Select()

        Finally
            ' Pronto para trabalhar
            Me.ExcelApp.DisplayAlerts = True
            ' Restores the Excel settings changed at the top, on every exit path.
            Me.ExcelApp.StatusBar = False
            Me.ExcelApp.ScreenUpdating = True
        End Try
    End Sub

    ''' <summary>
    ''' Reads the matrix sheet and builds per-player phi values between alternatives. It then lists
    ''' every combination of one choice per player, or only the consensus rows, and scores each
    ''' combination for each player. The highest-scoring combinations are written with summary
    ''' statistics to a fresh "Jogo" sheet. The steps depend on each other in order: Matriz, then
    ''' ORV, then MatrizN, then MatrizPhi, then Lambdas, then MatrizGrau, then the output.
    ''' </summary>
    Private Sub CriarResolverJogo_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles CriarResolverJogo.OnClick

        Versao = "1.0.2"

        ' Avisando a pessoa para ter paciência
        Me.ExcelApp.DisplayAlerts = False
        Me.ExcelApp.StatusBar = "Por favor, aguarde..."
        Me.ExcelApp.ScreenUpdating = False
        ' The Finally below hands alerts, status bar and screen back to Excel on any exit.
        Try

        ' Decidir método de resolução
        Dim PHINumero, PHITodim, VetX, VetY, VetT, Iter As Integer
        Dim TotalGraus, SomaGraus, Norma1, SomaEntropia, GrauMaximo As Double
        Dim UsarPesos As Boolean

        ' For both recognised texts, VetX and VetY are 1, so the lambda and grade steps below
        ' always take their product branches. The two settings differ in the norm (PHINumero), the
        ' phi formula (PHITodim) and the lambda orientation (VetT).
        Select Case Me.Metodo.Text
            Case "Phi original"
                PHINumero = 1
                PHITodim = 1
                VetX = 1
                VetY = 1
                VetT = 0
            Case "Phi UTODIM"
                PHINumero = 2
                PHITodim = 2
                VetX = 1
                VetY = 1
                VetT = 1
        End Select

        ' Contadores
        Dim TodimK, TodimL, TodimL2, ContCriterios, ContCriterios2, ContPasso, ContColuna, ContJogador, Turno As Integer
        Dim ContJogador2, AjusteColuna, JogadoresDeAcordo, Counter, EQCount, JogadoresIguais, Grid As Integer
        Dim Flag As Boolean
        Dim JogadasViaveis, PosicaoRepeticao As Long

        ' Tempo de execução
        Dim tm As Object
        ' Fixed at 2, so the selection further down goes through Case 2, which keeps the
        ' combinations with the highest geometric grade.
        Dim MetodoEquilibrio As Integer = 2

        ' tm keeps the start time for the execution-time text written at the end. DateDiff
        ' compares it with Now in whole seconds.
        tm = Now
        ' Selecting by name throws if the matrix sheet does not exist. On success it makes
        ' ActiveSheet that sheet for the line below.
        Me.ExcelApp.ActiveWorkbook.Worksheets("Matriz e vetores").Select()

        ' Verificando os parâmetros e arrumando as variáveis
        Dim xlPlanilha As Excel.Worksheet
        xlPlanilha = Me.ExcelApp.ActiveSheet

        ' The dimensions come from the hidden cells written by CriarMatrizVetores_OnClick. Editing
        ' the ribbon boxes after the sheet was built therefore has no effect here.
        Dim Jogadores As Integer = xlPlanilha.Range("A1").Value
        Dim Alternativas As Integer = xlPlanilha.Range("A2").Value
        Dim Criterios As Integer = xlPlanilha.Range("A3").Value

        ' Testando se os parâmetros estão disponíveis
        If Jogadores > 9 Then
            ' Exit Sub inside Try still runs the Finally block, so Excel is restored even when the
            ' run stops at these limits of 9 players and 99 alternatives or criteria.
            Exit Sub
        End If

        If Alternativas > 99 Then
            Exit Sub
        End If

        If Criterios > 99 Then
            Exit Sub
        End If

        ' Matriz
        Dim Matriz As Double(,) = New Double(0 To Alternativas - 1, 0 To Criterios - 1) {}

        ' Copies the values at rows 5 to 4+A and columns C to 2+C into a zero-based array, so
        ' Matriz(k, c) is the value of alternative k+1 for criterion c+1.
        TodimK = 0
        While TodimK <= Alternativas - 1
            ContColuna = 0
            While ContColuna <= Criterios - 1
                Matriz(TodimK, ContColuna) = xlPlanilha.Cells(5 + TodimK, 3 + ContColuna).Value
                ContColuna = ContColuna + 1
            End While
            TodimK = TodimK + 1
        End While

        ' Vetores
        Dim VetorNomeJogs(0 To Jogadores - 1), VetorPesosJogs(0 To Jogadores - 1), _
        VetorPesosCrits(0 To Jogadores - 1), VetorLambdas(0 To Jogadores - 1), MatrizVetores(0 To Criterios - 1, 0 To Jogadores - 1) As Object

        ' Each player's name comes from column B, and the player's criterion weights from the rest
        ' of the row. They are stored criterion by player, so MatrizVetores(c, l) is player l's
        ' weight for criterion c.
        TodimL = 0
        While TodimL <= Jogadores - 1
            VetorNomeJogs(TodimL) = xlPlanilha.Cells(5 + Alternativas + 1 + TodimL, 2).Value
            ContColuna = 0
            While ContColuna <= Criterios - 1
                MatrizVetores(ContColuna, TodimL) = xlPlanilha.Cells(5 + Alternativas + 1 + TodimL, 3 + ContColuna).Value
                ContColuna = ContColuna + 1
            End While

            ' Every player gets the same three constants. VetorPesosCrits scales losses and the
            ' final shift in the UTODIM phi, VetorLambdas is the base of the exponential gain and
            ' loss, and VetorPesosJogs is read only when UsarPesos is set.
            VetorPesosCrits(TodimL) = 2.25
            VetorLambdas(TodimL) = 1000.0
            VetorPesosJogs(TodimL) = 1

            TodimL = TodimL + 1
        End While

        ' Norma
        Dim ORV(0 To Criterios - 1) As Object
        ' ORV(c) is the divisor for each criterion column. Case 1 uses the Euclidean length, the
        ' square root of the sum of squares; case 2 uses the plain sum. For a column holding 3 and
        ' 4, case 1 gives 5 and case 2 gives 7. The first addition treats the empty Object as
        ' zero.
        Select Case PHINumero
            Case 1  ' Calcula por colunas
                ContColuna = 0
                While ContColuna <= Criterios - 1
                    TodimK = 0
                    While TodimK <= Alternativas - 1
                        ORV(ContColuna) = ORV(ContColuna) + (Matriz(TodimK, ContColuna) ^ 2)
                        TodimK = TodimK + 1
                    End While
                    ORV(ContColuna) = ORV(ContColuna) ^ 0.5
                    ContColuna = ContColuna + 1
                End While
            Case 2  ' Calcula por colunas
                ContColuna = 0
                While ContColuna <= Criterios - 1
                    TodimK = 0
                    While TodimK <= Alternativas - 1
                        ORV(ContColuna) = ORV(ContColuna) + Matriz(TodimK, ContColuna)
                        TodimK = TodimK + 1
                    End While
                    ContColuna = ContColuna + 1
                End While
        End Select

        ' MatrizN
        Dim MatrizN As Object(,) = New Object(0 To Alternativas - 1, 0 To Criterios - 1) {}

        ' Normalising by ORV turns the column 3, 4 into 0.6, 0.8 under the Euclidean norm, or into
        ' 3/7, 4/7 under the sum.
        TodimK = 0
        While TodimK <= Alternativas - 1
            ContColuna = 0
            While ContColuna <= Criterios - 1
                MatrizN(TodimK, ContColuna) = Matriz(TodimK, ContColuna) / ORV(ContColuna)
                ContColuna = ContColuna + 1
            End While
            TodimK = TodimK + 1
        End While

        ' As matrizes de phi
        Dim MatrizPhi As Object(,,) = New Object(0 To Alternativas - 1, 0 To Jogadores - 1, 0 To Alternativas) {}

        ' MatrizPhi(k, l, j) is player l's phi of alternative k against alternative j. The extra
        ' slot j = A holds a reference value: the comparison against the ideal row in case 1, and
        ' the average over all j in case 2.
        Select Case PHITodim
            Case 1  ' Calcula phi original
                ' O <for> abaixo calcula as matrizes do PHI

                ' Cálculo da matriz 'X'
                Dim MatX As Object(,,) = New Object(0 To Alternativas, 0 To Criterios - 1, 0 To Jogadores - 1) {}

                ' Each normalised value is multiplied by the player's weight for that criterion.
                ' Row A of MatX is left free for the ideal vector filled in below.
                For TodimL = 0 To Jogadores - 1
                    For TodimK = 0 To Alternativas - 1
                        For ContColuna = 0 To Criterios - 1
                            MatX(TodimK, ContColuna, TodimL) = MatrizN(TodimK, ContColuna) * MatrizVetores(ContColuna, TodimL)
                        Next
                    Next
                Next

                ' Cálculo da matriz 'Y'
                Dim MatY As Object(,) = New Object(0 To Criterios - 1, 0 To Jogadores - 1) {}

                ' MatY(c, l) ends as the largest weighted value in criterion c for player l, which
                ' forms the components of that player's ideal vector.
                For TodimL = 0 To Jogadores - 1
                    For ContColuna = 0 To Criterios - 1
                        For TodimK = 0 To Alternativas - 1
                            If MatX(TodimK, ContColuna, TodimL) >= MatY(ContColuna, TodimL) Then
                                MatY(ContColuna, TodimL) = MatX(TodimK, ContColuna, TodimL)
                            End If
                        Next
                    Next
                Next

                ' Coleção de matriz para formar o valor de cada ij
                For TodimL = 0 To Jogadores - 1
                    ' Placing the maxima in row A lets the loops below treat the ideal point as
                    ' one more alternative through Iter = A.
                    For ContColuna = 0 To Criterios - 1
                        MatX(Alternativas, ContColuna, TodimL) = MatY(ContColuna, TodimL)
                    Next
                Next

                ' Yi(k, l, j) is the dot product of alternative k's weighted vector with row j's,
                ' where row A is the ideal. For example, (0.6, 0.8) and (0.8, 0.6) give 0.48 +
                ' 0.48 = 0.96.
                Dim ProdX As Object(,,,) = New Object(0 To Alternativas - 1, 0 To Criterios - 1, 0 To Jogadores - 1, 0 To Alternativas) {}
                Dim Yi As Object(,,) = New Object(0 To Alternativas - 1, 0 To Jogadores - 1, 0 To Alternativas) {}

                For Iter = 0 To Alternativas
                    For TodimL = 0 To Jogadores - 1
                        For TodimK = 0 To Alternativas - 1
                            For ContColuna = 0 To Criterios - 1
                                ProdX(TodimK, ContColuna, TodimL, Iter) = MatX(TodimK, ContColuna, TodimL) * MatX(Iter, ContColuna, TodimL)
                                Yi(TodimK, TodimL, Iter) = Yi(TodimK, TodimL, Iter) + ProdX(TodimK, ContColuna, TodimL, Iter)
                            Next
                        Next
                    Next
                Next

                ' Cálculo da matriz '|X| ^ 2'
                Dim ModX As Object(,,) = New Object(0 To Alternativas, 0 To Criterios - 1, 0 To Jogadores - 1) {}
                Dim ModY As Object(,) = New Object(0 To Alternativas, 0 To Jogadores - 1) {}

                ' ModY(k, l) is the squared length of row k, including the ideal row A, so the
                ' square roots below are vector lengths.
                For TodimL = 0 To Jogadores - 1
                    For TodimK = 0 To Alternativas
                        For ContColuna = 0 To Criterios - 1
                            ModX(TodimK, ContColuna, TodimL) = MatX(TodimK, ContColuna, TodimL) * MatX(TodimK, ContColuna, TodimL)
                            ModY(TodimK, TodimL) = ModY(TodimK, TodimL) + ModX(TodimK, ContColuna, TodimL)
                        Next
                    Next
                Next

                Dim Yij As Object(,,) = New Object(0 To Alternativas - 1, 0 To Jogadores - 1, 0 To Alternativas) {}
                Dim ModYi As Object(,) = New Object(0 To Jogadores - 1, 0 To Alternativas) {}
                Dim Ymaxij As Object(,,) = New Object(0 To Alternativas - 1, 0 To Jogadores - 1, 0 To Alternativas) {}

                ' Yij is the length of k's projection onto j, which is Yi / |j|, and Ymaxij is the
                ' cosine of the angle between them. With k = (0.6, 0.8) and j = (0.8, 0.6), |j| =
                ' 1, so both equal 0.96. ModYi is rewritten with the same |j| for every k.
                For Iter = 0 To Alternativas
                    For TodimL = 0 To Jogadores - 1
                        For TodimK = 0 To Alternativas - 1
                            Yij(TodimK, TodimL, Iter) = Yi(TodimK, TodimL, Iter) / (ModY(Iter, TodimL) ^ 0.5)
                            Ymaxij(TodimK, TodimL, Iter) = Yi(TodimK, TodimL, Iter) / ((ModY(TodimK, TodimL) * ModY(Iter, TodimL)) ^ 0.5)
                            ModYi(TodimL, Iter) = ModY(Iter, TodimL) ^ 0.5
                        Next
                    Next
                Next

                ' Uma adaptação no cálculo do Ymax(i,j)
                For Iter = 0 To Alternativas
                    For TodimL = 0 To Jogadores - 1
                        For TodimK = 0 To Alternativas - 1
                            ' The projection-to-length ratio is inverted when it reaches 1, so the
                            ' factor never exceeds 1, and is then multiplied by the cosine. In the
                            ' example the ratio 0.96 gives phi = 0.96 × 0.96 = 0.9216, and a ratio
                            ' of 1.25 would give 0.8 × cosine.
                            If Yij(TodimK, TodimL, Iter) < ModYi(TodimL, Iter) Then
                                MatrizPhi(TodimK, TodimL, Iter) = (Yij(TodimK, TodimL, Iter) / ModYi(TodimL, Iter)) * Ymaxij(TodimK, TodimL, Iter)
                            Else
                                MatrizPhi(TodimK, TodimL, Iter) = (1 / (Yij(TodimK, TodimL, Iter) / ModYi(TodimL, Iter))) * Ymaxij(TodimK, TodimL, Iter)
                            End If
                        Next
                    Next
                Next
            ' Here MatX holds the normalised values without weights, because the player's weights
            ' enter the gain and loss terms directly.
            Case 2  ' Calcula phi UTODIM

                ' O <for> abaixo calcula as matrizes do PHI
                Dim MatX As Object(,,) = New Object(0 To Alternativas, 0 To Criterios - 1, 0 To Jogadores - 1) {}

                For TodimL = 0 To Jogadores - 1
                    For TodimK = 0 To Alternativas - 1
                        For ContColuna = 0 To Criterios - 1
                            MatX(TodimK, ContColuna, TodimL) = MatrizN(TodimK, ContColuna)
                        Next
                    Next
                Next

                ' Max(i)(j)|X(i)(j)| --> MaxX
                Dim MaxX As Object(,) = New Object(0 To Criterios - 1, 0 To Jogadores - 1) {}

                ' MaxX(c, l) is the column maximum for each criterion, found the same way as MatY
                ' in the original phi.
                For TodimL = 0 To Jogadores - 1
                    For ContColuna = 0 To Criterios - 1
                        For TodimK = 0 To Alternativas - 1
                            If MatX(TodimK, ContColuna, TodimL) >= MaxX(ContColuna, TodimL) Then
                                MaxX(ContColuna, TodimL) = MatX(TodimK, ContColuna, TodimL)
                            End If
                        Next
                    Next
                Next

                ' Max(k){MaxX}
                For TodimL = 0 To Jogadores - 1
                    ' Row A receives the criterion maxima, just as the ideal row does in the
                    ' original phi.
                    For ContColuna = 0 To Criterios - 1
                        For TodimK = 0 To Alternativas
                            MatX(Alternativas, ContColuna, TodimL) = MaxX(ContColuna, TodimL)
                        Next
                    Next
                Next

                ' Distância de Haus(MU)
                For Iter = 0 To Alternativas - 1
                    For TodimL = 0 To Jogadores - 1
                        For TodimK = 0 To Alternativas - 1
                            For ContColuna = 0 To Criterios - 1
                                ' Phi is summed over criteria. Equal values add nothing. When k
                                ' exceeds j, the gain (1 − λ^−|d|)·w is added; otherwise the loss
                                ' θ·(1 − λ^−|d|)·w is subtracted, where θ is VetorPesosCrits. With
                                ' λ = 1000 and |d| = 0.1, λ^−0.1 ≈ 0.501, so the gain is about
                                ' 0.499·w and the loss about 1.122·w.
                                If MatX(Iter, ContColuna, TodimL) = MatX(TodimK, ContColuna, TodimL) Then
                                    MatrizPhi(TodimK, TodimL, Iter) = MatrizPhi(TodimK, TodimL, Iter) + 0
                                Else
                                    If MatX(Iter, ContColuna, TodimL) < MatX(TodimK, ContColuna, TodimL) Then
                                        MatrizPhi(TodimK, TodimL, Iter) = MatrizPhi(TodimK, TodimL, Iter) + ((1 - (VetorLambdas(TodimL) ^ (-1 * Math.Abs(MatX(Iter, ContColuna, TodimL) - MatX(TodimK, ContColuna, TodimL))))) * MatrizVetores(ContColuna, TodimL))
                                    Else
                                        MatrizPhi(TodimK, TodimL, Iter) = MatrizPhi(TodimK, TodimL, Iter) - ((VetorPesosCrits(TodimL) * (1 - (VetorLambdas(TodimL) ^ (-1 * Math.Abs(MatX(Iter, ContColuna, TodimL) - MatX(TodimK, ContColuna, TodimL)))))) * MatrizVetores(ContColuna, TodimL))
                                    End If
                                End If
                                If ContColuna = Criterios - 1 Then
                                    MatrizPhi(TodimK, TodimL, Iter) = (MatrizPhi(TodimK, TodimL, Iter) + VetorPesosCrits(TodimL)) / (1 + VetorPesosCrits(TodimL))
                                    ' At the last criterion the sum is mapped to (s + θ)/(1 + θ),
                                    ' so a zero sum becomes 2.25/3.25 ≈ 0.692. Slot A accumulates
                                    ' these values over j, and because Iter is the outermost loop
                                    ' it is divided by A at the last j, giving the mean. For
                                    ' example, phis of 0.6, 0.692 and 0.8 average to about 0.697.
                                    If Iter = Alternativas - 1 Then
                                        MatrizPhi(TodimK, TodimL, Alternativas) = (MatrizPhi(TodimK, TodimL, Alternativas) + MatrizPhi(TodimK, TodimL, Iter)) / Alternativas
                                    Else
                                        MatrizPhi(TodimK, TodimL, Alternativas) = MatrizPhi(TodimK, TodimL, Alternativas) + MatrizPhi(TodimK, TodimL, Iter)
                                    End If
                                End If
                            Next
                        Next
                    Next
                Next

        End Select

        ' Excluir a planilha "Jogo" se já existir
        Dim xlSheets As Excel.Sheets
        xlSheets = Me.ExcelApp.ActiveWorkbook.Worksheets
        Dim ContPlanilha As Integer

        ' Same single-deletion pattern as for "Matriz e vetores", so the new "Jogo" sheet can take
        ' its name.
        For ContPlanilha = 1 To xlSheets.Count
            If xlSheets(ContPlanilha).Name = "Jogo" Then
                xlSheets(ContPlanilha).Delete()
                Exit For
            End If
        Next

        ' Restringir à consenso?
        If Restringir.Pressed = False Then
            ' Caso contrário, o número de linhas pode ser excessivo e estourar a memória do Excel

            JogadasViaveis = CLng(Alternativas ^ Jogadores)
            ' 1048576 is the row limit of an Excel worksheet. A^J is taken as Long because 99^9,
            ' about 9.1e17, overflows Integer but fits in Long. For example, 10 alternatives and 6
            ' players give 1,000,000 rows and stay unrestricted, while a seventh player gives
            ' 10,000,000 rows and switches to consensus.
            ' Combinations start at row 5, so at most 1048576 - 4 of them fit.
            If JogadasViaveis > 1048576 - 4 Then
                ' Consensus keeps only the A combinations in which every player picks the same
                ' alternative.
                JogadasViaveis = Alternativas
                ' Pressing the ribbon toggle here makes the check further down take the consensus
                ' branch. The toggle also stays on for later runs.
                Restringir.Pressed = True
                MsgBox("Devido ao número máximo de linhas do Excel, o UFManager restringiu a busca às soluções de consenso")
            End If
        Else
            ' With the toggle on, only consensus rows are listed, whatever the counts are.
            JogadasViaveis = Alternativas
        End If

        ' MatrizJogadas
        Dim MatrizJogadas(0 To JogadasViaveis - 1, 0 To Jogadores - 1) As Object

        ' Player column c cycles through 1 to A, repeating each value A^c times, so column 0
        ' changes fastest. With A = 2 and J = 2, column 0 reads 1, 2, 1, 2 and column 1 reads 1,
        ' 1, 2, 2, which lists all four combinations. PosicaoRepeticao counts the repeats still
        ' due before the value advances.
        If Restringir.Pressed = False Then
            Grid = 0
            PosicaoRepeticao = 0
            For ContColuna = 0 To Jogadores - 1
                ContCriterios2 = 1
                For TodimK = 0 To JogadasViaveis - 1
                    If ContCriterios2 <= Alternativas Then
                        MatrizJogadas(TodimK, ContColuna) = ContCriterios2
                        If PosicaoRepeticao = 0 Then
                            ContCriterios2 = ContCriterios2 + 1
                            PosicaoRepeticao = CLng((Alternativas ^ Grid) - 1)
                        Else
                            PosicaoRepeticao = PosicaoRepeticao - 1
                        End If
                    Else
                        ContCriterios2 = 1
                        MatrizJogadas(TodimK, ContColuna) = ContCriterios2
                        If PosicaoRepeticao = 0 Then
                            ContCriterios2 = ContCriterios2 + 1
                        Else
                            PosicaoRepeticao = PosicaoRepeticao - 1
                        End If
                    End If
                Next
                Grid = Grid + 1
                PosicaoRepeticao = CLng((Alternativas ^ Grid) - 1)
            Next
        Else
            ' Row k of the consensus list has every player choosing alternative k+1.
            For ContColuna = 0 To Jogadores - 1
                For TodimK = 0 To JogadasViaveis - 1
                    MatrizJogadas(TodimK, ContColuna) = TodimK + 1
                Next
            Next
        End If

        ' Lambdas(Alternativas)(Alternativas)(Jogadores)
        ' Lambda(i)(j)
        Dim Lambdas(0 To Alternativas - 1, 0 To Alternativas - 1, 0 To Jogadores - 1) As Object
        ' Lambdas(i, j, l) combines one phi entry with the slot-A reference of alternative i for
        ' player l. With VetT = 1 it uses phi of j against i; with VetT = 0 it uses phi of i
        ' against j. Case 1 multiplies the two values and case 2 adds them.
        Select Case VetX

            Case 1  ' Calcula Lambda phi original
                For TodimL = 0 To Jogadores - 1
                    For ContColuna = 0 To Alternativas - 1
                        For TodimK = 0 To Alternativas - 1
                            If VetT = 1 Then
                                Lambdas(TodimK, ContColuna, TodimL) = MatrizPhi(ContColuna, TodimL, TodimK) * MatrizPhi(TodimK, TodimL, Alternativas)
                            Else
                                Lambdas(TodimK, ContColuna, TodimL) = MatrizPhi(TodimK, TodimL, ContColuna) * MatrizPhi(TodimK, TodimL, Alternativas)
                            End If
                        Next
                    Next
                Next
            Case 2  ' Calcula Lambda phi UTODIM
                For TodimL = 0 To Jogadores - 1
                    For ContColuna = 0 To Alternativas - 1
                        For TodimK = 0 To Alternativas - 1
                            If VetT = 1 Then
                                Lambdas(TodimK, ContColuna, TodimL) = MatrizPhi(ContColuna, TodimL, TodimK) + MatrizPhi(TodimK, TodimL, Alternativas)
                            Else
                                Lambdas(TodimK, ContColuna, TodimL) = MatrizPhi(TodimK, TodimL, ContColuna) + MatrizPhi(TodimK, TodimL, Alternativas)
                            End If
                        Next
                    Next
                Next
        End Select

        ' MatrizGrau
        Dim MatrizGrau(0 To JogadasViaveis - 1, 0 To Jogadores - 1) As Object
        ' Product grades start at 1 and additive grades at 0, so the first factor or term sets the
        ' value.
        Select Case VetY
            Case 1  ' Matriz GRAU inicialmente com 1
                For TodimL = 0 To Jogadores - 1
                    For TodimK = 0 To JogadasViaveis - 1
                        MatrizGrau(TodimK, TodimL) = 1
                    Next
                Next
            Case 2  ' Matriz GRAU inicialmente com 0
                For TodimL = 0 To Jogadores - 1
                    For TodimK = 0 To JogadasViaveis - 1
                        MatrizGrau(TodimK, TodimL) = 0
                    Next
                Next
        End Select

        ' Grau/NT (i)(j)
        Select Case VetY
            ' For each combination and player l, the grade multiplies, over players 1 to J−1, the
            ' lambda indexed by that player's choice and by player 0's choice. The −1 turns the
            ' 1-based choices into indices. With J = 2 the grade is Lambdas(choice1 − 1, choice0 −
            ' 1, l). With J = 1 the loop is empty and the grade stays 1.
            Case 1
                For TodimL = 0 To Jogadores - 1
                    For TodimK = 0 To JogadasViaveis - 1
                        For ContColuna = 1 To Jogadores - 1
                            MatrizGrau(TodimK, TodimL) = MatrizGrau(TodimK, TodimL) * Lambdas(MatrizJogadas(TodimK, ContColuna) - 1, MatrizJogadas(TodimK, 0) - 1, TodimL)
                        Next
                    Next
                Next
            Case 2
                For TodimL = 0 To Jogadores - 1
                    For TodimK = 0 To JogadasViaveis - 1
                        For ContColuna = 1 To Jogadores - 1
                            MatrizGrau(TodimK, TodimL) = MatrizGrau(TodimK, TodimL) + Lambdas(MatrizJogadas(TodimK, ContColuna) - 1, MatrizJogadas(TodimK, 0) - 1, TodimL)
                        Next
                    Next
                Next
        End Select

        ' Criar página para o log de resultados
        Dim xlPlanilha2 As Excel.Worksheet
        ' Grid is reset because the same repetition counters are replayed while writing the
        ' combinations.
        Grid = 0

        ' After:=xlPlanilha places the results sheet right behind the matrix sheet.
        xlPlanilha2 = Me.ExcelApp.ActiveWorkbook.Worksheets.Add(After:=xlPlanilha)

        xlPlanilha2.Name = "Jogo"

        ' Rótulos de identificação
        xlPlanilha2.Range("A1").Value = Jogadores
        ' As on the matrix sheet, A1 and A2 keep hidden counts in white font.
        xlPlanilha2.Range("A2").Value = Alternativas

        ' Área de rótulos
        xlPlanilha2.Range("A1").Font.Color = RGB(255, 255, 255)
        xlPlanilha2.Range("A2").Font.Color = RGB(255, 255, 255)
        ' The counters follow the same pattern as the enumeration, but each written value is read
        ' from MatrizJogadas. Consensus rows are therefore written correctly as well, with
        ' combinations in columns B to J+1 from row 5.
        PosicaoRepeticao = 0
        For ContColuna = 0 To Jogadores - 1
            ContCriterios2 = 1
            For TodimK = 0 To JogadasViaveis - 1
                If ContCriterios2 <= Alternativas Then
                    xlPlanilha2.Cells(5 + TodimK, 2 + ContColuna).Value = MatrizJogadas(TodimK, ContColuna)
                    If PosicaoRepeticao = 0 Then
                        ContCriterios2 = ContCriterios2 + 1
                        PosicaoRepeticao = CLng((Alternativas ^ Grid) - 1)
                    Else
                        PosicaoRepeticao = PosicaoRepeticao - 1
                    End If
                Else
                    ContCriterios2 = 1
                    xlPlanilha2.Cells(5 + TodimK, 2 + ContColuna).Value = MatrizJogadas(TodimK, ContColuna)
                    If PosicaoRepeticao = 0 Then
                        ContCriterios2 = ContCriterios2 + 1
                    Else
                        PosicaoRepeticao = PosicaoRepeticao - 1
                    End If
                End If
            Next
            Grid = Grid + 1
            PosicaoRepeticao = CLng((Alternativas ^ Grid) - 1)
        Next

        ' MatrizGrau
        For TodimL = 1 To Jogadores
            ' Player names head the grade columns, which start at column J+2. With J = 2, the
            ' choices fill B:C and the grades fill D:E.
            xlPlanilha2.Cells(4, Jogadores + TodimL + 1).Value = VetorNomeJogs(TodimL - 1)
        Next

        For TodimL = 0 To Jogadores - 1
            For TodimK = 0 To JogadasViaveis - 1
                ' Assigning to the Range itself sets its default Value.
                xlPlanilha2.Cells(5 + TodimK, Jogadores + TodimL + 2) = MatrizGrau(TodimK, TodimL)
            Next
        Next

        ' Roda loop de acordo com o método selecionado para determinar o equilíbrio de grau
        Select Case MetodoEquilibrio
            ' Runs only when MetodoEquilibrio is 1. Reference choices are kept in
            ' EquilibrioReferendum. For each reference, players are visited from last to first,
            ' looking for their highest grade among rows that match the reference and do not lower
            ' the other players' current grades. A row is reported when the result matches the
            ' reference.
            Case 1
                ' EquilibriosJogo
                Dim EquilibriosJogo(0 To Jogadores) As Object
                ' EquilibrioReferendum
                Dim EquilibrioReferendum(0 To Jogadores) As Object
                Dim VetorV1(0 To Jogadores) As Object
                ' PhiGrauJogador
                Dim PhiGrauJogador(0 To Jogadores) As Object
                ' PhiGrauJogadorJogo
                Dim PhiGrauJogadorJogo(0 To Jogadores) As Object

                Iter = 1
                Turno = 1
                Grid = 0

                Dim VetorV(0 To Jogadores - 1) As Object

                ' Variáveis de controle
                JogadoresDeAcordo = 0
                AjusteColuna = -1
                Counter = 0
                Flag = True

                ' Every reference position except the last player's starts at alternative 1.
                For TodimK = 0 To Jogadores - 2
                    EquilibrioReferendum(TodimK) = 1
                Next

                For ContCriterios = 0 To Jogadores - 2
                    For ContPasso = 1 To Alternativas
                        AjusteColuna = -1
                        For ContCriterios2 = 1 To Jogadores
                            ' Walks the players from index J−1 down to 0.
                            TodimL = Jogadores - ContCriterios2
                            If (TodimL = Jogadores - 1) And PhiGrauJogadorJogo(Counter) <> "" Then
                                VetorV(TodimL) = PhiGrauJogador(Counter)
                                EquilibriosJogo(TodimL) = PhiGrauJogadorJogo(Counter)
                                Flag = False
                                Counter = Counter + 1
                                TodimL = TodimL - 1
                            End If
                            For TodimK = 0 To JogadasViaveis - 1
                                If MatrizGrau(TodimK, TodimL) = VetorV(TodimL) Then
                                    If TodimL <> Jogadores - 1 Then
                                        ' Último equilíbrio de j
                                        For ContJogador2 = 1 To Jogadores - 1
                                            ' A player counts as agreeing when their choice in
                                            ' this row equals the reference and their grade here
                                            ' is at least their current best in VetorV.
                                            If (MatrizJogadas(TodimK, Jogadores - ContJogador2 - 1) = EquilibrioReferendum(Jogadores - ContJogador2 - 1)) And (MatrizGrau(TodimK, ContJogador2) >= VetorV(ContJogador2)) Then
                                                JogadoresDeAcordo = JogadoresDeAcordo + 1
                                            End If
                                        Next
                                        If JogadoresDeAcordo = Jogadores - 1 Then
                                            VetorV(TodimL) = MatrizGrau(TodimK, TodimL)
                                            EquilibriosJogo(TodimL) = MatrizJogadas(TodimK, TodimL)
                                        End If
                                        JogadoresDeAcordo = 0
                                    Else
                                        If Flag = True Then
                                            ' Pega qualquer solução
                                            For ContJogador2 = 1 To Jogadores - 1
                                                If (MatrizJogadas(TodimK, Jogadores - ContJogador2 - 1) = EquilibrioReferendum(Jogadores - ContJogador2 - 1)) And (MatrizGrau(TodimK, ContJogador2) >= VetorV(ContJogador2)) Then
                                                    JogadoresDeAcordo = JogadoresDeAcordo + 1
                                                End If
                                            Next
                                            If JogadoresDeAcordo = Jogadores - 1 Then
                                                If Flag = True Then
                                                    PhiGrauJogadorJogo(Grid) = MatrizJogadas(TodimK, Jogadores - 1)
                                                    PhiGrauJogador(Grid) = MatrizGrau(TodimK, TodimL)
                                                    Grid = Grid + 1
                                                End If
                                            End If
                                            JogadoresDeAcordo = 0
                                        End If
                                    End If
                                End If

                                ' Encontra grau maior
                                If MatrizGrau(TodimK, TodimL) > VetorV(TodimL) Then

                                    For ContColuna = 2 + AjusteColuna To Jogadores
                                        If ContColuna <= Jogadores Then
                                            If Jogadores - ContColuna <> TodimL Then
                                                If MatrizJogadas(TodimK, Jogadores - ContColuna) = EquilibrioReferendum(Jogadores - ContColuna) Then
                                                    TodimL2 = TodimL2 + 1
                                                    JogadoresIguais = JogadoresIguais - 1
                                                Else
                                                    If Jogadores - ContColuna <> Jogadores Then
                                                        ContColuna = Jogadores
                                                        TodimL2 = 0
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next

                                    If AjusteColuna = 0 Then
                                        If MatrizJogadas(TodimK, Jogadores - 1) = EquilibriosJogo(Jogadores - 1) Then
                                            TodimL2 = TodimL2 + 1
                                        End If
                                    End If

                                    If TodimL2 = Jogadores - 1 Then
                                        VetorV(TodimL) = MatrizGrau(TodimK, TodimL)
                                        EquilibriosJogo(TodimL) = MatrizJogadas(TodimK, Jogadores - ContCriterios2)
                                    End If

                                    ' Impede sobreposição de soluções de jogadores de grau 1
                                    If TodimL = Jogadores - 1 Then
                                        If PhiGrauJogadorJogo(0) <> "" Then
                                            For ContJogador2 = 1 To Jogadores - 1
                                                If (MatrizJogadas(TodimK, Jogadores - ContJogador2 - 1) = EquilibrioReferendum(Jogadores - ContJogador2 - 1)) And (MatrizGrau(TodimK, ContJogador2) >= VetorV(ContJogador2)) Then
                                                    JogadoresDeAcordo = JogadoresDeAcordo + 1
                                                End If
                                            Next
                                            If JogadoresDeAcordo = Jogadores - 1 Then
                                                Counter = 0
                                                For ContJogador = 0 To Jogadores - 1
                                                    PhiGrauJogadorJogo(ContJogador) = ""
                                                    PhiGrauJogador(ContJogador) = ""
                                                Next
                                            End If
                                            JogadoresDeAcordo = 0
                                        End If
                                    End If
                                End If
                                TodimL2 = 0
                            Next

                            AjusteColuna = 0
                            TodimL2 = 0
                            Turno = Turno + 1

                            If Turno > Jogadores Then
                                Turno = 1
                            End If
                            If ContCriterios2 > 1 Then
                                If TodimL <> Jogadores Then
                                    If EquilibriosJogo(TodimL) <> EquilibrioReferendum(TodimL) Then ' Identificar se trata de um grau vetorial de mesma dimensão do problema
                                        ContCriterios2 = Jogadores
                                    End If
                                End If
                            End If
                        Next

                        ' Once the walk reaches player 0, the found choices are compared with the
                        ' reference. Setting TodimL2 to J+1 leaves the For early, so the check
                        ' TodimL2 = J−2 below holds only if no mismatch was found.
                        If TodimL = 0 Then
                            For TodimL2 = 0 To Jogadores - 2
                                If EquilibriosJogo(TodimL2) <> EquilibrioReferendum(TodimL2) Then
                                    TodimL2 = Jogadores + 1
                                End If
                                If TodimL2 = Jogadores - 2 Then
                                    xlPlanilha2.Cells(5 + Iter - 1, (Jogadores * 2) + 3).Value = "Equilíbrio " & Iter
                                    xlPlanilha2.Cells(5 + Iter - 1, (Jogadores * 3) + 5).Value = "Pagamentos"
                                    For ContJogador = 0 To Jogadores - 1
                                        xlPlanilha2.Cells(4, ((Jogadores * 2) + 4) + ContJogador).Value = VetorNomeJogs(ContJogador)
                                        xlPlanilha2.Cells(4, ((Jogadores * 3) + 6) + ContJogador).Value = VetorNomeJogs(ContJogador)
                                    Next
                                    xlPlanilha2.Cells(4, (Jogadores * 4) + 7).Value = "Média"
                                    xlPlanilha2.Cells(4, (Jogadores * 4) + 9).Value = "Norma"
                                    xlPlanilha2.Cells(4, (Jogadores * 4) + 10).Value = "Entropia"
                                    xlPlanilha2.Cells(4, (Jogadores * 4) + 12).Value = "Norma+Entropia"
                                    For ContJogador = 0 To Jogadores - 1
                                        ' The statistics are the same as in Case 2: mean,
                                        ' Euclidean norm and normalised entropy of VetorV, plus
                                        ' the norm-plus-entropy sum.
                                        TotalGraus = TotalGraus + VetorV(ContJogador)
                                        Norma1 = Norma1 + (VetorV(ContJogador) ^ 2)
                                        SomaGraus = SomaGraus + VetorV(ContJogador)
                                    Next
                                    For ContJogador = 0 To Jogadores - 1
                                        SomaEntropia = SomaEntropia + (((VetorV(ContJogador) / TotalGraus) * Math.Log(VetorV(ContJogador) / TotalGraus)))
                                    Next
                                    For ContJogador = 0 To Jogadores - 1
                                        VetorV1(ContJogador) = EquilibriosJogo(ContJogador)
                                        xlPlanilha2.Cells(5 + EQCount, (Jogadores * 2) + 3 + ContJogador + 1).Value = VetorV1(ContJogador)
                                        xlPlanilha2.Cells(5 + EQCount, (Jogadores * 3) + 5 + ContJogador + 1).Value = VetorV(ContJogador)
                                    Next
                                    xlPlanilha2.Cells(5 + EQCount, (Jogadores * 4) + 7).Value = SomaGraus / Jogadores
                                    xlPlanilha2.Cells(5 + EQCount, (Jogadores * 4) + 9).Value = Norma1 ^ 0.5
                                    'ent
                                    xlPlanilha2.Cells(5 + EQCount, (Jogadores * 4) + 10).Value = (-1 * SomaEntropia) / Math.Log(Jogadores)
                                    xlPlanilha2.Cells(5 + EQCount, (Jogadores * 4) + 12).Value = ((-1 * SomaEntropia) / Math.Log(Jogadores)) + (Norma1 ^ 0.5)
                                    TotalGraus = 0
                                    SomaEntropia = 0
                                    Norma1 = 0
                                    SomaGraus = 0
                                    EQCount = EQCount + 1
                                    Iter = Iter + 1
                                End If
                            Next
                        End If

                        Grid = 0
                        If PhiGrauJogadorJogo(Counter) = "" Then
                            ' Inicializa vetor de equilíbrios e índices para Phi-grau dos jogadores
                            Flag = True
                            Counter = 0
                            For ContJogador = 0 To Jogadores - 1
                                PhiGrauJogadorJogo(ContJogador) = ""
                                PhiGrauJogador(ContJogador) = ""
                            Next
                            ' Advances the reference for the current position to the next
                            ' alternative while one remains.
                            If 1 + ContPasso <> Alternativas + 1 Then
                                EquilibrioReferendum(ContCriterios) = 1 + ContPasso
                            End If
                        Else
                            ' Decrementing the loop variable makes the next iteration retry the
                            ' same alternative while stored candidates remain.
                            ContPasso = ContPasso - 1
                        End If
                        If ContPasso = Alternativas Then
                            If Jogadores > 2 Then
                                For TodimK = 2 To Jogadores
                                    If EquilibrioReferendum(Jogadores - TodimK) <> Alternativas Then
                                        ' Setting TodimK to J+2 breaks the loop. Only a full pass
                                        ' leaves TodimK at J+1, which means every checked position
                                        ' already holds A, and the outer loop then ends.
                                        TodimK = Jogadores + 2
                                    End If
                                Next
                                If TodimK = Jogadores + 1 Then
                                    ContCriterios = Jogadores
                                Else
                                    ' Carries like an odometer over positions 1 to J−1. The first
                                    ' position below A is increased and the loop stops; positions
                                    ' at A are reset to 1. Setting ContCriterios to −1 restarts
                                    ' the outer loop at 0 after its Next.
                                    For ContCriterios2 = 1 To Jogadores - 1
                                        If EquilibrioReferendum(ContCriterios2) <> Alternativas Then
                                            EquilibrioReferendum(ContCriterios2) = EquilibrioReferendum(ContCriterios2) + 1
                                            ContCriterios2 = Jogadores - 1
                                        Else
                                            EquilibrioReferendum(ContCriterios2) = 1
                                        End If
                                    Next
                                    EquilibrioReferendum(ContCriterios) = 1
                                    ContCriterios = -1
                                End If
                            Else
                                ContCriterios = Jogadores
                            End If
                        End If
                        ' Reinicia VetorV
                        For ContJogador2 = 0 To Jogadores - 1
                            ' Each new reference starts with every player's best grade back at
                            ' zero.
                            VetorV(ContJogador2) = 0
                        Next

                    Next
                Next
            Case 2
                ' Funciona assim: encontra o maior grau e depois testa para encontrar as soluções
                Dim GrauJogada(0 To JogadasViaveis - 1) As Object
                Dim VetorLinha(0 To Jogadores - 1) As Object
                Dim VetorV1(0 To Jogadores - 1) As Object

                GrauMaximo = 0
                EQCount = 0
                For TodimK = 0 To JogadasViaveis - 1
                    GrauJogada(TodimK) = 1
                Next
                For TodimK = 0 To JogadasViaveis - 1
                    For ContColuna = 0 To Jogadores - 1
                        ' UsarPesos keeps its default False here, so each grade is raised to 1/J
                        ' and the score is the geometric mean. Grades of 0.8 and 0.5 give √0.4 ≈
                        ' 0.632. With the weights of 1, the weighted branch would give the plain
                        ' product.
                        If UsarPesos Then
                            GrauJogada(TodimK) = GrauJogada(TodimK) * (MatrizGrau(TodimK, ContColuna) ^ VetorPesosJogs(ContColuna))
                        Else
                            GrauJogada(TodimK) = GrauJogada(TodimK) * (MatrizGrau(TodimK, ContColuna) ^ (1 / Jogadores))
                        End If
                    Next
                    ' GrauMaximo keeps the highest score seen so far; a tie leaves its value
                    ' unchanged.
                    If GrauJogada(TodimK) >= GrauMaximo Then
                        GrauMaximo = GrauJogada(TodimK)
                    End If
                Next

                ' Layout for J players: a "Solução n" label in column 2J+3, choices from 2J+4,
                ' "Pagamentos" in 3J+5, grades from 3J+6, mean in 4J+7, norm in 4J+9, entropy in
                ' 4J+10 and norm plus entropy in 4J+12. With J = 2 these are G, H:I, K, L:M, O, Q,
                ' R and T.
                For ContJogador = 0 To Jogadores - 1
                    xlPlanilha2.Cells(4, (Jogadores * 2) + 4 + ContJogador).Value = VetorNomeJogs(ContJogador)
                    xlPlanilha2.Cells(4, (Jogadores * 3) + 6 + ContJogador).Value = VetorNomeJogs(ContJogador)
                Next
                xlPlanilha2.Cells(4, (Jogadores * 4) + 7).Value = "Média"
                xlPlanilha2.Cells(4, (Jogadores * 4) + 9).Value = "Norma"
                xlPlanilha2.Cells(4, (Jogadores * 4) + 10).Value = "Entropia"
                xlPlanilha2.Cells(4, (Jogadores * 4) + 12).Value = "Norma+Entropia"
                For TodimK = 0 To JogadasViaveis - 1
                    ' GrauMaximo is copied from GrauJogada, so exact equality matches every
                    ' combination tied at the maximum, and each one gets its own solution row.
                    If GrauJogada(TodimK) = GrauMaximo Then
                        xlPlanilha2.Cells(5 + EQCount, (Jogadores * 2) + 3).Value = "Solução " & EQCount + 1
                        xlPlanilha2.Cells(5 + EQCount, (Jogadores * 3) + 5).Value = "Pagamentos"
                        For ContJogador = 0 To Jogadores - 1
                            ' TotalGraus must be complete before the entropy loop, which is why
                            ' that loop is separate. Entropy is −Σ p·ln p / ln J with p = grade /
                            ' total. Grades 0.8 and 0.2 give a mean of 0.5, a norm of √0.68 ≈
                            ' 0.825, an entropy of 0.500/0.693 ≈ 0.722 and a sum of about 1.546.
                            VetorLinha(ContJogador) = MatrizGrau(TodimK, ContJogador)
                            TotalGraus = TotalGraus + VetorLinha(ContJogador)
                            Norma1 = Norma1 + (VetorLinha(ContJogador) ^ 2)
                            SomaGraus = SomaGraus + VetorLinha(ContJogador)
                        Next
                        For ContJogador = 0 To Jogadores - 1
                            SomaEntropia = SomaEntropia + (((VetorLinha(ContJogador) / TotalGraus) * Math.Log(VetorLinha(ContJogador) / TotalGraus)))
                        Next
                        For ContJogador = 0 To Jogadores - 1
                            VetorV1(ContJogador) = MatrizJogadas(TodimK, ContJogador)
                            xlPlanilha2.Cells(5 + EQCount, (Jogadores * 2) + 3 + ContJogador + 1).Value = MatrizJogadas(TodimK, ContJogador)
                            xlPlanilha2.Cells(5 + EQCount, (Jogadores * 3) + 5 + ContJogador + 1).Value = VetorLinha(ContJogador)
                        Next
                        xlPlanilha2.Cells(5 + EQCount, (Jogadores * 4) + 7).Value = SomaGraus / Jogadores
                        xlPlanilha2.Cells(5 + EQCount, (Jogadores * 4) + 9).Value = Norma1 ^ 0.5
                        'ent
                        xlPlanilha2.Cells(5 + EQCount, (Jogadores * 4) + 10).Value = (-1 * SomaEntropia) / Math.Log(Jogadores)
                        xlPlanilha2.Cells(5 + EQCount, (Jogadores * 4) + 12).Value = ((-1 * SomaEntropia) / Math.Log(Jogadores)) + (Norma1 ^ 0.5)
                        ' The accumulators are declared at method level, so they must be cleared
                        ' before the next solution row.
                        TotalGraus = 0
                        SomaEntropia = 0
                        Norma1 = 0
                        SomaGraus = 0
                        EQCount = EQCount + 1
                    End If
                Next
        End Select

        ' EQCount is the number of solution rows written. When it is zero, a message goes to
        ' column 2J+2 next to the same timing label.
        If EQCount > 0 Then
            ' The elapsed seconds give the whole minutes and, modulo 60, the seconds left, so 125
            ' seconds read as 2 minutes and 5 seconds.
            xlPlanilha2.Cells(2, 2).Value = "UFManager, versão acadêmica " & Versao & " (calculado em " & Now & " com tempo de execução de " & (DateDiff("s", tm, Now) \ 60) & " minutos e " & (DateDiff("s", tm, Now) Mod 60) & " segundos)"
        Else
            xlPlanilha2.Cells(2, 2).Value = "UFManager, versão acadêmica " & Versao & " (calculado em " & Now & " com tempo de execução de " & (DateDiff("s", tm, Now) \ 60) & " minutos e " & (DateDiff("s", tm, Now) Mod 60) & " segundos)"
            xlPlanilha2.Cells(4, (Jogadores * 2) + 2).Value = "Não foram encontrados equilíbrios/soluções."
        End If

        ' Desproteger a área de escrita
        xlPlanilha2.Range(xlPlanilha2.Cells(4, Jogadores + 2), xlPlanilha2.Cells(4 + JogadasViaveis, (Jogadores * 2) + 1)).Locked = False

        ' Proteger a planilha
        xlPlanilha2.Protect("8sdsjkfs89dsjh__9sd8**jsdf")

        ' Leaves the user on the results sheet.
        Me.ExcelApp.ActiveWorkbook.Worksheets("Jogo").Select()

        Finally
            ' Pronto para trabalhar
            Me.ExcelApp.DisplayAlerts = True
            Me.ExcelApp.StatusBar = False
            Me.ExcelApp.ScreenUpdating = True
        End Try
    End Sub

    ''' <summary>
    ''' FollowHyperlink goes through the active workbook, opening the page in a new window and
    ''' adding it to the history.
    ''' </summary>
    Private Sub SobreUFManager_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles SobreUFManager.OnClick
        Me.ExcelApp.ActiveWorkbook.FollowHyperlink("http://software.example/ufmanager/", , True, True)
    End Sub

End Class
