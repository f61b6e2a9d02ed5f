' Stand-in for Add-in Express, the commercial library that hosts the add-in in Office, which no
' registry here serves. It holds only the members the add-in uses: registering adds the module to
' the add-ins that the Excel stand-in loads when it starts, and the ribbon controls keep what the
' designer sets, so that a host finds them in the module's container and clicks the buttons.
Imports System.ComponentModel
Imports System.Drawing

Namespace AddinExpress.MSO

    Public Class ADXAddinModule
        Inherits Component

        ''' <summary>
        ''' Stands in for the registry entries: the add-ins that a new Excel stand-in loads.
        ''' </summary>
        Friend Shared ReadOnly Registered As New List(Of Type)
        Private Shared Current As ADXAddinModule
        Private Host As Object

        Public Property AddinName As String
        Public Property SupportedApps As ADXOfficeHostApp

        Public Shared Sub ADXRegister(ByVal t As Type)
            If Not Registered.Contains(t) Then Registered.Add(t)
        End Sub

        Public Shared Sub ADXUnregister(ByVal t As Type)
            Registered.Remove(t)
        End Sub

        Public Shared ReadOnly Property CurrentInstance() As ADXAddinModule
            Get
                Return Current
            End Get
        End Property

        Public ReadOnly Property HostApplication() As Object
            Get
                Return Host
            End Get
        End Property

        ''' <summary>
        ''' Called by the host once it has created the module.
        ''' </summary>
        Friend Sub Connect(ByVal Application As Object)
            Host = Application
            Current = Me
        End Sub

        Public Overridable Function GetContainer() As IContainer
            Return Nothing
        End Function

        ''' <summary>
        ''' Takes the controls off the host's ribbon; this ribbon lives only in the container.
        ''' </summary>
        Public Overridable Sub UninstallControls()
        End Sub

    End Class

    ''' <summary>
    ''' The control handed to a button's OnClick.
    ''' </summary>
    Public Interface IRibbonControl
    End Interface

    ''' <summary>
    ''' One base for every ribbon control: made with the module's container and added to it, so
    ''' that the host finds the controls through GetContainer().Components in the designer's order.
    ''' </summary>
    Public Class ADXRibbonControl
        Inherits Component

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Property Caption As String
        Public Property Id As String
        Public Property Ribbons As ADXRibbons
        Public Property ImageTransparentColor As Color
        Public ReadOnly Property Controls As New List(Of ADXRibbonControl)
        Public ReadOnly Property Items As New List(Of ADXRibbonControl)
        Public Property BoxStyle As ADXRibbonXBoxStyle
        Public Property MaxLength As Integer
        Public Property ShowCaption As Boolean
        Public Property SizeString As String
        Public Property Glyph As Image
        Public Property Size As ADXRibbonXControlSize
        Public Property Text As String
        Public Property Pressed As Boolean

    End Class

    Public Class ADXRibbonButton
        Inherits ADXRibbonControl
        Implements IRibbonControl

        Public Event OnClick(ByVal sender As Object, ByVal control As IRibbonControl, ByVal pressed As Boolean)

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        ''' <summary>
        ''' Called by the host when the user clicks the button.
        ''' </summary>
        Public Sub Click()
            RaiseEvent OnClick(Me, Me, False)
        End Sub

    End Class

    Public Class ADXRibbonTab
        Inherits ADXRibbonControl
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class ADXRibbonGroup
        Inherits ADXRibbonControl
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class ADXRibbonBox
        Inherits ADXRibbonControl
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class ADXRibbonLabel
        Inherits ADXRibbonControl
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class ADXRibbonEditBox
        Inherits ADXRibbonControl
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class ADXRibbonComboBox
        Inherits ADXRibbonControl
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class ADXRibbonItem
        Inherits ADXRibbonControl
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class ADXRibbonCheckBox
        Inherits ADXRibbonControl
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    ''' <summary>
    ''' The ribbons a control shows on; the designer gives every control the value 524288.
    ''' </summary>
    <Flags()> _
    Public Enum ADXRibbons
        ExcelWorkbook = 524288
    End Enum

    Public Enum ADXRibbonXBoxStyle
        adxRibbonXBoxStyleHorizontal
    End Enum

    Public Enum ADXRibbonXControlSize
        adxRibbonXControlSizeLarge
    End Enum

    Public Enum ADXOfficeHostApp
        OHA_Excel
    End Enum

End Namespace
