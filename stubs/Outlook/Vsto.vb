' Stand-in for the VSTO runtime and Office's command bars (not VSTO, not Office): the base class of
' an Outlook add-in and its factory, the ribbon classes, the task pane collection, the startup
' attribute and Office.Core's CommandBar types, with the members an add-in's designer code and its
' handlers use. The host creates the Factory with its Outlook Application, the add-in with that
' factory, calls HostStartup (Initialize, data bindings, FinishInitialization and so Startup) and
' HostShutdown; a ribbon button's PerformClick raises Click as a click in Outlook would.
Imports System.ComponentModel
Imports System.Drawing

Namespace Microsoft.VisualStudio.Tools.Applications.Runtime

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class StartupObjectAttribute
        Inherits Attribute
        Public ReadOnly Property Index As Integer

        Public Sub New(index As Integer)
            Me.Index = index
        End Sub
    End Class

    ''' <summary>The document-level data cache; Outlook add-ins have none, so no host hands one in.</summary>
    Public Class CachedDataHost
        Public ReadOnly Property IsCacheInitialized As Boolean
        Public Sub FillCachedData(owner As Object)
        End Sub
        Public Sub StartCaching(owner As Object, member As String)
        End Sub
        Public Sub StopCaching(owner As Object, member As String)
        End Sub
        Public Function IsCached(owner As Object, member As String) As Boolean
            Return False
        End Function
        Public Function NeedsFill(owner As Object, member As String) As Boolean
            Return False
        End Function
    End Class

End Namespace

Namespace Microsoft.Office.Tools

    Public Class Factory
        ''' <summary>
        ''' Every argument is ignored and the collection gets no panes, unlike the host-bound
        ''' collection that VSTO makes.
        ''' </summary>
        Public Function CreateCustomTaskPaneCollection(serviceProvider As IServiceProvider, container As IContainer, name As String, identifier As String, owner As Object) As CustomTaskPaneCollection
            Return New CustomTaskPaneCollection()
        End Function
    End Class

    Public Class CustomTaskPaneCollection
        Implements IDisposable
        Public Sub BeginInit()
        End Sub
        Public Sub EndInit()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Outlook

    ''' <summary>The add-in's factory: it carries the host's Outlook Application and makes the ribbon factory.</summary>
    Public Class Factory
        Inherits Microsoft.Office.Tools.Factory
        Public ReadOnly Property HostApplication As Microsoft.Office.Interop.Outlook.Application
        Private ReadOnly _ribbons As New Microsoft.Office.Tools.Ribbon.RibbonFactory

        Public Sub New(application As Microsoft.Office.Interop.Outlook.Application)
            HostApplication = application
        End Sub

        Public Function GetRibbonFactory() As Microsoft.Office.Tools.Ribbon.RibbonFactory
            Return _ribbons
        End Function
    End Class

    Public MustInherit Class OutlookAddInBase
        Implements IDisposable
        Private ReadOnly _factory As Factory

        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Protected Sub New(factory As Factory, serviceProvider As IServiceProvider, primaryCookie As String, identifier As String)
            _factory = factory
        End Sub

        Protected ReadOnly Property DataHost As Microsoft.VisualStudio.Tools.Applications.Runtime.CachedDataHost

        Protected Function GetHostItem(Of T)(type As Type, name As String) As T
            ' Type and name are ignored: the factory's Outlook Application is cast to whatever T
            ' is asked for, where VSTO looks the host item up by them.
            Return CType(CObj(_factory.HostApplication), T)
        End Function

        Protected Overridable Sub Initialize()
        End Sub
        Protected Overridable Sub InitializeDataBindings()
        End Sub
        Protected Overridable Sub FinishInitialization()
        End Sub
        Protected Sub BeginInit()
        End Sub
        Protected Sub EndInit()
        End Sub

        Protected Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Host side: what VSTO does as Outlook loads the add-in.</summary>
        Public Sub HostStartup()
            Initialize()
            InitializeDataBindings()
            FinishInitialization()
        End Sub

        ''' <summary>Host side: what VSTO does as Outlook closes.</summary>
        Public Sub HostShutdown()
            OnShutdown()
        End Sub

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Ribbon

    Public Class RibbonFactory
        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab
        End Function
        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup
        End Function
        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton
        End Function
    End Class

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
        Public ReadOnly Property Control As RibbonControl

        Public Sub New(control As RibbonControl)
            Me.Control = control
        End Sub
    End Class

    Public MustInherit Class RibbonComponent
        Public Property Name As String = ""
        Public Property Label As String = ""
        Public Sub SuspendLayout()
        End Sub
        Public Sub ResumeLayout(performLayout As Boolean)
        End Sub
        Public Sub PerformLayout()
        End Sub
    End Class

    Public MustInherit Class RibbonControl
        Inherits RibbonComponent
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property Description As String = ""
        Public Property ScreenTip As String = ""
        Public Property SuperTip As String = ""
        Public Property KeyTip As String = ""
    End Class

    Public Class RibbonButton
        Inherits RibbonControl
        Public Property Image As Image
        Public Property ShowImage As Boolean
        Public Property ShowLabel As Boolean = True
        ''' <summary>
        ''' ControlSize is a plain Integer here, while VSTO types it as Office's RibbonControlSize
        ''' enum.
        ''' </summary>
        Public Property ControlSize As Integer
        Public Event Click As EventHandler(Of RibbonControlEventArgs)

        ''' <summary>Host side: the user clicks the button.</summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs(Me))
        End Sub
    End Class

    Public Class RibbonGroup
        Inherits RibbonControl
        Public ReadOnly Property Items As New List(Of RibbonControl)
    End Class

    Public Class RibbonTab
        Inherits RibbonControl
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public MustInherit Class RibbonBase
        Inherits Component
        Public ReadOnly Property Factory As RibbonFactory
        Public Property Name As String = ""
        Public Property RibbonType As String = ""
        Public ReadOnly Property Tabs As New List(Of RibbonTab)
        Public Event Load As EventHandler(Of RibbonUIEventArgs)

        Protected Sub New(factory As RibbonFactory)
            Me.Factory = factory
        End Sub

        ''' <summary>Host side: Outlook shows the ribbon.</summary>
        Public Sub HostLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs)
        End Sub
    End Class

    ''' <summary>The add-in's ribbons, made on first use.</summary>
    Public MustInherit Class RibbonCollectionBase
        Private ReadOnly _factory As RibbonFactory
        Private ReadOnly _ribbons As New Dictionary(Of Type, Object)

        Protected Sub New(factory As RibbonFactory)
            _factory = factory
        End Sub

        Protected Function GetRibbon(Of T As {RibbonBase, New})() As T
            ' T's own parameterless constructor makes the ribbon on first request, and it is kept
            ' after that, where in VSTO the host hands the ribbon in.
            If Not _ribbons.ContainsKey(GetType(T)) Then _ribbons(GetType(T)) = New T()
            Return DirectCast(_ribbons(GetType(T)), T)
        End Function

        Protected Function GetRibbonContextCollection(Of T)(context As Object) As T
            ' The context is ignored, so every Outlook window gets this same collection cast to T.
            Return CType(CObj(Me), T)
        End Function
    End Class

End Namespace

Namespace Microsoft.Office.Core

    Public Enum MsoControlType
        msoControlButton = 1
        msoControlPopup = 10
    End Enum

    Public Enum MsoButtonStyle
        msoButtonAutomatic = 0
        msoButtonIcon = 1
        msoButtonCaption = 2
        msoButtonIconAndCaption = 3
    End Enum

    Public Delegate Sub _CommandBarButtonEvents_ClickEventHandler(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

    Public Class CommandBars
        Implements IEnumerable
        ''' <summary>
        ''' Only these two bars exist, and a bar cannot be looked up by name as it can through
        ''' Office's CommandBars indexer.
        ''' </summary>
        Private ReadOnly _bars As New List(Of CommandBar) From {New CommandBar With {.Name = "Menu Bar"}, New CommandBar With {.Name = "Standard"}}

        Public Function ActiveMenuBar() As CommandBar
            Return _bars(0)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _bars.GetEnumerator()
        End Function
    End Class

    Public Class CommandBar
        Public Property Name As String = ""
        Public ReadOnly Property Controls As New CommandBarControls
    End Class

    Public Class CommandBarControls
        Inherits List(Of Object)

        Public Overloads Function Add(Optional Type As Object = Nothing, Optional Id As Object = Nothing, Optional Parameter As Object = Nothing, Optional Before As Object = Nothing, Optional Temporary As Object = Nothing) As Object
            ' Any Type but msoControlPopup makes a button, and Id, Parameter, Before and Temporary
            ' are ignored, so the control goes last instead of before position Before as in
            ' Office.
            Dim c As Object = If(CInt(Type) = MsoControlType.msoControlPopup, New CommandBarPopup(), New CommandBarButton())
            MyBase.Add(c)
            Return c
        End Function
    End Class

    Public MustInherit Class CommandBarControl
        Public Property Caption As String = ""
        Public Property TooltipText As String = ""
        Public Property Visible As Boolean
        Public Property Enabled As Boolean = True
        Public Property BeginGroup As Boolean
        Public Property Tag As String = ""
        ''' <summary>
        ''' The control stays in its parent's Controls list, unlike Office, where Delete removes it.
        ''' </summary>
        Public Sub Delete(Optional Temporary As Object = Nothing)
        End Sub
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl
        Public ReadOnly Property Controls As New CommandBarControls
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl
        Public Property Style As MsoButtonStyle
        Public Property Picture As stdole.IPictureDisp
        Public Property Mask As stdole.IPictureDisp
        ''' <summary>
        ''' Nothing here raises Click, while Office raises it when the user clicks the button.
        ''' </summary>
        Public Event Click As _CommandBarButtonEvents_ClickEventHandler
    End Class

End Namespace
