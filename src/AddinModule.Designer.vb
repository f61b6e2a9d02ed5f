Partial Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

    'ADX - Required by the Add-in Express Add-in Module template
    'NOTE: The following procedure is required by the Add-in Express Add-in Modules
    'It can be modified using the Add-in Designer 
    'do not modify it using the code editor.
    Private components As System.ComponentModel.IContainer
    'this method needs to be public to be visible to the Add-in Express Add-in Designer
    Public Overrides Function GetContainer() As System.ComponentModel.IContainer
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If
        Return components
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.EnableVisualStyles()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'ADX - Required by the Add-in Express Add-in Module template
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        'Do not delete or move this code
        Try
            If disposing AndAlso Not components Is Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
        'Do not delete or move this code
    End Sub

    'ADX - Required by the Add-in Express Add-in Module template
    'NOTE: The following procedure is required by the Add-in Express Add-in Modules
    'It can be modified using the Add-in Designer 
    'do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager 
        resources = New System.ComponentModel.ComponentResourceManager(GetType(AddinModule))
        Me.UFManager = New AddinExpress.MSO.ADXRibbonTab(Me.components)
        Me.Configuracao = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.ParteI = New AddinExpress.MSO.ADXRibbonBox(Me.components)
        Me.JogadoresTexto = New AddinExpress.MSO.ADXRibbonLabel(Me.components)
        Me.AlternativasTexto = New AddinExpress.MSO.ADXRibbonLabel(Me.components)
        Me.CriteriosTexto = New AddinExpress.MSO.ADXRibbonLabel(Me.components)
        Me.ParteII = New AddinExpress.MSO.ADXRibbonBox(Me.components)
        Me.Jogadores = New AddinExpress.MSO.ADXRibbonEditBox(Me.components)
        Me.Alternativas = New AddinExpress.MSO.ADXRibbonEditBox(Me.components)
        Me.Criterios = New AddinExpress.MSO.ADXRibbonEditBox(Me.components)
        Me.ParteIII = New AddinExpress.MSO.ADXRibbonBox(Me.components)
        Me.SeparadorI = New AddinExpress.MSO.ADXRibbonLabel(Me.components)
        Me.ParteIV = New AddinExpress.MSO.ADXRibbonBox(Me.components)
        Me.CriarMatrizVetores = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.Solucao = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.ParteV = New AddinExpress.MSO.ADXRibbonBox(Me.components)
        Me.Metodo = New AddinExpress.MSO.ADXRibbonComboBox(Me.components)
        Me.PHIOriginal = New AddinExpress.MSO.ADXRibbonItem(Me.components)
        Me.PHIUTodim = New AddinExpress.MSO.ADXRibbonItem(Me.components)
        Me.Restringir = New AddinExpress.MSO.ADXRibbonCheckBox(Me.components)
        Me.ParteVI = New AddinExpress.MSO.ADXRibbonBox(Me.components)
        Me.SeparadorII = New AddinExpress.MSO.ADXRibbonLabel(Me.components)
        Me.ParteVII = New AddinExpress.MSO.ADXRibbonBox(Me.components)
        Me.CriarResolverJogo = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.Sobre = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.SobreUFManager = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        '
        'UFManager
        '
        Me.UFManager.Caption = "UFManager"
        Me.UFManager.Controls.Add(Me.Configuracao)
        Me.UFManager.Controls.Add(Me.Solucao)
        Me.UFManager.Controls.Add(Me.Sobre)
        Me.UFManager.Id = "adxRibbonTab_62cc1f21cdb44aab9fd01a920899e0d0"
        Me.UFManager.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'Configuracao
        '
        Me.Configuracao.Caption = "Configuração"
        Me.Configuracao.Controls.Add(Me.ParteI)
        Me.Configuracao.Controls.Add(Me.ParteII)
        Me.Configuracao.Controls.Add(Me.ParteIII)
        Me.Configuracao.Controls.Add(Me.ParteIV)
        Me.Configuracao.Id = "adxRibbonGroup_9be0b99496284ffc8bcc0c6ce07c8c84"
        Me.Configuracao.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Configuracao.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'ParteI
        '
        Me.ParteI.BoxStyle = AddinExpress.MSO.ADXRibbonXBoxStyle.adxRibbonXBoxStyleHorizontal
        Me.ParteI.Controls.Add(Me.JogadoresTexto)
        Me.ParteI.Controls.Add(Me.AlternativasTexto)
        Me.ParteI.Controls.Add(Me.CriteriosTexto)
        Me.ParteI.Id = "adxRibbonBox_7e2229de7d484825bad76632b4cfce6a"
        Me.ParteI.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'JogadoresTexto
        '
        Me.JogadoresTexto.Caption = "Jogadores"
        Me.JogadoresTexto.Id = "adxRibbonLabel_c451db0235124122b0ae1687da3197ae"
        Me.JogadoresTexto.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'AlternativasTexto
        '
        Me.AlternativasTexto.Caption = "Alternativas"
        Me.AlternativasTexto.Id = "adxRibbonLabel_42beae317ccb484182e27ba029d9f70b"
        Me.AlternativasTexto.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'CriteriosTexto
        '
        Me.CriteriosTexto.Caption = "Critérios"
        Me.CriteriosTexto.Id = "adxRibbonLabel_3fb530eb006041128ce3d28412901c56"
        Me.CriteriosTexto.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'ParteII
        '
        Me.ParteII.BoxStyle = AddinExpress.MSO.ADXRibbonXBoxStyle.adxRibbonXBoxStyleHorizontal
        Me.ParteII.Controls.Add(Me.Jogadores)
        Me.ParteII.Controls.Add(Me.Alternativas)
        Me.ParteII.Controls.Add(Me.Criterios)
        Me.ParteII.Id = "adxRibbonBox_dad1de6a0fb046c5bd046ace8f5a24fc"
        Me.ParteII.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'Jogadores
        '
        Me.Jogadores.Id = "adxRibbonEditBox_46852b88726b487a8381b3b7fa376731"
        Me.Jogadores.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Jogadores.MaxLength = 1
        Me.Jogadores.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        Me.Jogadores.ShowCaption = false
        Me.Jogadores.SizeString = "ww"
        '
        'Alternativas
        '
        Me.Alternativas.Id = "adxRibbonEditBox_40864fe046734b6a8d81b73f6b384263"
        Me.Alternativas.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Alternativas.MaxLength = 2
        Me.Alternativas.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        Me.Alternativas.ShowCaption = false
        Me.Alternativas.SizeString = "ww"
        '
        'Criterios
        '
        Me.Criterios.Caption = "Critérios"
        Me.Criterios.Id = "adxRibbonEditBox_fda8cc98e45d4b94bf705f64842a1b2d"
        Me.Criterios.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Criterios.MaxLength = 2
        Me.Criterios.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        Me.Criterios.ShowCaption = false
        Me.Criterios.SizeString = "ww"
        '
        'ParteIII
        '
        Me.ParteIII.BoxStyle = AddinExpress.MSO.ADXRibbonXBoxStyle.adxRibbonXBoxStyleHorizontal
        Me.ParteIII.Controls.Add(Me.SeparadorI)
        Me.ParteIII.Id = "adxRibbonBox_b95f34c4989a4d03b9161988ade2e451"
        Me.ParteIII.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'SeparadorI
        '
        Me.SeparadorI.Caption = " "
        Me.SeparadorI.Id = "adxRibbonLabel_e640704b5e234a38b31e53566b394dc2"
        Me.SeparadorI.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'ParteIV
        '
        Me.ParteIV.BoxStyle = AddinExpress.MSO.ADXRibbonXBoxStyle.adxRibbonXBoxStyleHorizontal
        Me.ParteIV.Controls.Add(Me.CriarMatrizVetores)
        Me.ParteIV.Id = "adxRibbonBox_dcf3070e4e1b4c889371167b9d3b5693"
        Me.ParteIV.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'CriarMatrizVetores
        '
        Me.CriarMatrizVetores.Caption = "Criar matriz e vetores"
        Me.CriarMatrizVetores.Glyph = resources.GetObject("CriarMatrizVetores.Glyph")
        Me.CriarMatrizVetores.Id = "adxRibbonButton_96b7a6d7824e49dfbcb06d2c9e5739fb"
        Me.CriarMatrizVetores.ImageTransparentColor = System.Drawing.Color.White
        Me.CriarMatrizVetores.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        Me.CriarMatrizVetores.Size = AddinExpress.MSO.ADXRibbonXControlSize.adxRibbonXControlSizeLarge
        '
        'Solucao
        '
        Me.Solucao.Caption = "Solução"
        Me.Solucao.Controls.Add(Me.ParteV)
        Me.Solucao.Controls.Add(Me.ParteVI)
        Me.Solucao.Controls.Add(Me.ParteVII)
        Me.Solucao.Id = "adxRibbonGroup_bf650a42fc4b4320ad2bc0d27176e6cb"
        Me.Solucao.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Solucao.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'ParteV
        '
        Me.ParteV.BoxStyle = AddinExpress.MSO.ADXRibbonXBoxStyle.adxRibbonXBoxStyleHorizontal
        Me.ParteV.Controls.Add(Me.Metodo)
        Me.ParteV.Controls.Add(Me.Restringir)
        Me.ParteV.Id = "adxRibbonBox_11a598e1add2491281273d8160dcb523"
        Me.ParteV.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'Metodo
        '
        Me.Metodo.Caption = "Função par-a-par"
        Me.Metodo.Id = "adxRibbonComboBox_fbf8e19c202345beb4d0e1b822fe5b9c"
        Me.Metodo.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Metodo.Items.Add(Me.PHIOriginal)
        Me.Metodo.Items.Add(Me.PHIUTodim)
        Me.Metodo.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        Me.Metodo.SizeString = "wwwwwwwwww"
        Me.Metodo.Text = "Phi UTODIM"
        '
        'PHIOriginal
        '
        Me.PHIOriginal.Caption = "Phi original"
        Me.PHIOriginal.Id = "adxRibbonItem_9020b11398204e8e97616e0cfacc568e"
        Me.PHIOriginal.ImageTransparentColor = System.Drawing.Color.Transparent
        '
        'PHIUTodim
        '
        Me.PHIUTodim.Caption = "Phi UTODIM"
        Me.PHIUTodim.Id = "adxRibbonItem_bc90000752b145a49920ffeb38bf5cb0"
        Me.PHIUTodim.ImageTransparentColor = System.Drawing.Color.Transparent
        '
        'Restringir
        '
        Me.Restringir.Caption = "Restringir à soluções de consenso"
        Me.Restringir.Id = "adxRibbonCheckBox_3b42dfd512734d018fb1f67506dfbd32"
        Me.Restringir.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'ParteVI
        '
        Me.ParteVI.BoxStyle = AddinExpress.MSO.ADXRibbonXBoxStyle.adxRibbonXBoxStyleHorizontal
        Me.ParteVI.Controls.Add(Me.SeparadorII)
        Me.ParteVI.Id = "adxRibbonBox_7a39cfb26ea24937805caa1278144fb0"
        Me.ParteVI.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'SeparadorII
        '
        Me.SeparadorII.Caption = " "
        Me.SeparadorII.Id = "adxRibbonLabel_962e45a2f99148d8a1981d481094088a"
        Me.SeparadorII.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'ParteVII
        '
        Me.ParteVII.BoxStyle = AddinExpress.MSO.ADXRibbonXBoxStyle.adxRibbonXBoxStyleHorizontal
        Me.ParteVII.Controls.Add(Me.CriarResolverJogo)
        Me.ParteVII.Id = "adxRibbonBox_68b42d7d29624ebfa6201fb7b65d49d2"
        Me.ParteVII.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'CriarResolverJogo
        '
        Me.CriarResolverJogo.Caption = "Criar e solucionar jogo"
        Me.CriarResolverJogo.Glyph = resources.GetObject("CriarResolverJogo.Glyph")
        Me.CriarResolverJogo.Id = "adxRibbonButton_f6082f1f76ea436980c1b68083881a07"
        Me.CriarResolverJogo.ImageTransparentColor = System.Drawing.Color.White
        Me.CriarResolverJogo.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        Me.CriarResolverJogo.Size = AddinExpress.MSO.ADXRibbonXControlSize.adxRibbonXControlSizeLarge
        '
        'Sobre
        '
        Me.Sobre.Caption = "Sobre"
        Me.Sobre.Controls.Add(Me.SobreUFManager)
        Me.Sobre.Id = "adxRibbonGroup_40004d2002d044b1a0fd38f018cdf51b"
        Me.Sobre.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Sobre.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        '
        'SobreUFManager
        '
        Me.SobreUFManager.Caption = "Sobre o UFManager versão acadêmica"
        Me.SobreUFManager.Glyph = resources.GetObject("SobreUFManager.Glyph")
        Me.SobreUFManager.Id = "adxRibbonButton_8276f164d69e4362a6f981d6e01e5819"
        Me.SobreUFManager.ImageTransparentColor = System.Drawing.Color.White
        Me.SobreUFManager.Ribbons = CType(524288,AddinExpress.MSO.ADXRibbons)
        Me.SobreUFManager.Size = AddinExpress.MSO.ADXRibbonXControlSize.adxRibbonXControlSizeLarge
        '
        'AddinModule
        '
        Me.AddinName = "UFManager"
        Me.SupportedApps = AddinExpress.MSO.ADXOfficeHostApp.OHA_Excel

End Sub

    Private WithEvents UFManager As AddinExpress.MSO.ADXRibbonTab

    Friend WithEvents Configuracao As AddinExpress.MSO.ADXRibbonGroup

    Friend WithEvents ParteI As AddinExpress.MSO.ADXRibbonBox

    Friend WithEvents JogadoresTexto As AddinExpress.MSO.ADXRibbonLabel

    Friend WithEvents AlternativasTexto As AddinExpress.MSO.ADXRibbonLabel

    Friend WithEvents CriteriosTexto As AddinExpress.MSO.ADXRibbonLabel

    Friend WithEvents ParteIII As AddinExpress.MSO.ADXRibbonBox

    Friend WithEvents SeparadorI As AddinExpress.MSO.ADXRibbonLabel

    Friend WithEvents ParteIV As AddinExpress.MSO.ADXRibbonBox

    Friend WithEvents CriarMatrizVetores As AddinExpress.MSO.ADXRibbonButton

    Friend WithEvents Solucao As AddinExpress.MSO.ADXRibbonGroup

    Friend WithEvents ParteV As AddinExpress.MSO.ADXRibbonBox

    Friend WithEvents Metodo As AddinExpress.MSO.ADXRibbonComboBox

    Friend WithEvents PHIOriginal As AddinExpress.MSO.ADXRibbonItem

    Friend WithEvents PHIUTodim As AddinExpress.MSO.ADXRibbonItem

    Friend WithEvents Restringir As AddinExpress.MSO.ADXRibbonCheckBox

    Friend WithEvents ParteVI As AddinExpress.MSO.ADXRibbonBox

    Friend WithEvents SeparadorII As AddinExpress.MSO.ADXRibbonLabel

    Friend WithEvents ParteVII As AddinExpress.MSO.ADXRibbonBox

    Friend WithEvents CriarResolverJogo As AddinExpress.MSO.ADXRibbonButton

    Friend WithEvents ParteII As AddinExpress.MSO.ADXRibbonBox

    Friend WithEvents Jogadores As AddinExpress.MSO.ADXRibbonEditBox

    Friend WithEvents Alternativas As AddinExpress.MSO.ADXRibbonEditBox

    Friend WithEvents Criterios As AddinExpress.MSO.ADXRibbonEditBox

    Friend WithEvents Sobre As AddinExpress.MSO.ADXRibbonGroup

    Friend WithEvents SobreUFManager As AddinExpress.MSO.ADXRibbonButton
End Class
