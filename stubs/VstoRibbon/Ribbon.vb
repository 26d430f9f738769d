' Stands in for the VSTO runtime: the ribbon, its factory and its controls (Microsoft.Office.Tools.Ribbon),
' the add-in base (Microsoft.Office.Tools.AddInBase) and Excel's factory (Microsoft.Office.Tools.Excel).

Namespace Microsoft.Office.Tools.Ribbon

    Public Delegate Sub RibbonControlEventHandler(ByVal sender As Object, ByVal e As RibbonControlEventArgs)
    Public Delegate Sub RibbonUIEventHandler(ByVal sender As Object, ByVal e As RibbonUIEventArgs)

    Public Class RibbonControlEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Enum RibbonControlIdType
        Custom
        Office
    End Enum

    Public Class RibbonControlId
        Public Property ControlIdType As RibbonControlIdType = RibbonControlIdType.Custom
    End Class

    ''' <summary>
    ''' What every part of a ribbon has. Layout calls are accepted and do nothing: the host draws
    ''' the ribbon from the controls as they stand.
    ''' </summary>
    Public MustInherit Class RibbonComponent
        Inherits Component

        Public Property Name As String
        Public Property Tag As Object

        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(ByVal performLayout As Boolean)
        End Sub

        Public Sub PerformLayout()
        End Sub
    End Class

    Public MustInherit Class RibbonControl
        Inherits RibbonComponent

        Public Property Label As String
        Public Property Visible As Boolean = True
        Public Property Image As Image
        Public Property ShowImage As Boolean
    End Class

    Public Class RibbonTab
        Inherits RibbonComponent

        Public Property Label As String
        Public ReadOnly Property ControlId As New RibbonControlId
        Public ReadOnly Property Groups As IList(Of RibbonGroup) = New List(Of RibbonGroup)
    End Class

    Public Class RibbonGroup
        Inherits RibbonComponent

        Public Property Label As String
        Public ReadOnly Property Items As IList(Of RibbonControl) = New List(Of RibbonControl)
    End Class

    Public Class RibbonMenu
        Inherits RibbonControl

        Public ReadOnly Property Items As IList(Of RibbonControl) = New List(Of RibbonControl)
    End Class

    Public Class RibbonButton
        Inherits RibbonControl

        Public Event Click As RibbonControlEventHandler

        ''' <summary>
        ''' Host entry point: a click on the button.
        ''' </summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs)
        End Sub
    End Class

    Public Class RibbonDropDownItem
        Inherits RibbonComponent

        Public Property Label As String
    End Class

    Public Class RibbonDropDown
        Inherits RibbonControl

        Private _selectedItemIndex As Integer

        Public Event SelectionChanged As RibbonControlEventHandler

        Public ReadOnly Property Items As IList(Of RibbonDropDownItem) = New List(Of RibbonDropDownItem)

        ''' <summary>
        ''' Setting the index from code selects the item and raises nothing, as in Office.
        ''' </summary>
        Public Property SelectedItemIndex As Integer
            Get
                Return _selectedItemIndex
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= Items.Count Then
                    Throw New ArgumentOutOfRangeException("SelectedItemIndex")
                End If
                _selectedItemIndex = value
            End Set
        End Property

        Public Property SelectedItem As RibbonDropDownItem
            Get
                If Items.Count = 0 Then Return Nothing
                Return Items(_selectedItemIndex)
            End Get
            Set(ByVal value As RibbonDropDownItem)
                SelectedItemIndex = Items.IndexOf(value)
            End Set
        End Property

        ''' <summary>
        ''' Host entry point: the user picks the item at index.
        ''' </summary>
        Public Sub PerformSelectionChanged(ByVal index As Integer)
            SelectedItemIndex = index
            RaiseEvent SelectionChanged(Me, New RibbonControlEventArgs)
        End Sub
    End Class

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

        Public Function CreateRibbonMenu() As RibbonMenu
            Return New RibbonMenu
        End Function

        Public Function CreateRibbonDropDown() As RibbonDropDown
            Return New RibbonDropDown
        End Function

        Public Function CreateRibbonDropDownItem() As RibbonDropDownItem
            Return New RibbonDropDownItem
        End Function
    End Class

    Public Class RibbonBase
        Inherits Component

        Public Event Load As RibbonUIEventHandler

        Public ReadOnly Property Factory As RibbonFactory
        Public ReadOnly Property Tabs As IList(Of RibbonTab) = New List(Of RibbonTab)
        Public Property Name As String
        Public Property RibbonType As String

        Protected Sub New(ByVal factory As RibbonFactory)
            Me.Factory = factory
        End Sub

        ''' <summary>
        ''' These layout calls are empty in this stub, whereas VSTO's RibbonBase suspends, resumes
        ''' and performs the ribbon's layout logic; here nothing is laid out or deferred.
        ''' </summary>
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(ByVal performLayout As Boolean)
        End Sub

        Public Sub PerformLayout()
        End Sub

        ''' <summary>
        ''' Host entry point: Office has loaded the ribbon.
        ''' </summary>
        Public Sub OnLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs)
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Tools

    ''' <summary>
    ''' The add-in's base: the loader sets HostApplication, then calls OnStartup; OnShutdown when it
    ''' unloads the add-in.
    ''' </summary>
    Public MustInherit Class AddInBase

        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Public Property HostApplication As Object

        Public Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Public Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Excel

    Public Class ApplicationFactory

        Public Function GetRibbonFactory() As Microsoft.Office.Tools.Ribbon.RibbonFactory
            Return New Microsoft.Office.Tools.Ribbon.RibbonFactory
        End Function
    End Class

End Namespace
