' Stand-in for Telerik UI for ASP.NET AJAX, which no package registry serves. It holds only the
' members that the login page calls; RadAjaxManager hands its partial updates on to the
' UpdatePanel and ScriptManager of System.Web.Extensions.

Namespace Telerik.Web.UI

    ''' <summary>
    ''' Holds inline script in the page head; a plain container is all the page needs.
    ''' </summary>
    Public Class RadCodeBlock
        Inherits Control
    End Class

    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    Public Class SearchBoxDropDownSettings
        Public Property Height As Unit
    End Class

    Public Class SearchContext
        Public Property ShowDefaultItem As Boolean
    End Class

    ''' <summary>
    ''' A plain text box: the page switches off every search feature, so only the typed text counts.
    ''' </summary>
    Public Class RadSearchBox
        Inherits TextBox

        Public Property Skin As String
        Public ReadOnly Property DropDownSettings As New SearchBoxDropDownSettings()
        Public ReadOnly Property SearchContext As New SearchContext()
        Public Property ShowSearchButton As Boolean
        Public Property ShowLoadingIcon As Boolean
        Public Property EnableAutoComplete As Boolean
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
        Public Property UpdatePanelRenderMode As UpdatePanelRenderMode
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New List(Of AjaxUpdatedControl)()
    End Class

    Public Class AjaxSettingsCollection
        Inherits List(Of AjaxSetting)
    End Class

    ''' <summary>
    ''' Makes each AjaxControlID post back asynchronously and re-renders only the controls listed
    ''' under the control that started the postback, so the other inputs keep what was typed.
    ''' </summary>
    Public Class RadAjaxManager
        Inherits Control
        Implements IAttributeAccessor

        Private ReadOnly attributes As New Dictionary(Of String, String)()
        Private ReadOnly panels As New Dictionary(Of String, UpdatePanel)()

        Public ReadOnly Property AjaxSettings As New AjaxSettingsCollection()

        Public Function GetAttribute(key As String) As String Implements IAttributeAccessor.GetAttribute
            Dim value As String = Nothing
            attributes.TryGetValue(key, value)
            Return value
        End Function

        Public Sub SetAttribute(key As String, value As String) Implements IAttributeAccessor.SetAttribute
            attributes(key) = value
        End Sub

        Protected Overrides Sub OnInit(e As EventArgs)
            MyBase.OnInit(e)
            AddHandler Page.InitComplete, AddressOf WrapUpdatedControls
            AddHandler Page.PreRender, AddressOf UpdateListedPanels
        End Sub

        ''' <summary>
        ''' Runs once every control of the page exists, and before view state is loaded into them.
        ''' </summary>
        Private Sub WrapUpdatedControls(sender As Object, e As EventArgs)
            Dim manager As ScriptManager = ScriptManager.GetCurrent(Page)
            For Each setting As AjaxSetting In AjaxSettings
                manager.RegisterAsyncPostBackControl(Page.FindControl(setting.AjaxControlID))
                For Each updated As AjaxUpdatedControl In setting.UpdatedControls
                    If Not panels.ContainsKey(updated.ControlID) Then
                        panels.Add(updated.ControlID, WrapInPanel(Page.FindControl(updated.ControlID), updated.UpdatePanelRenderMode))
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' The panel takes the control's place. UpdatePanel is no naming container, so the control
        ''' keeps its client id, which the page's script looks up.
        ''' </summary>
        Private Shared Function WrapInPanel(target As Control, renderMode As UpdatePanelRenderMode) As UpdatePanel
            Dim panel As New UpdatePanel()
            panel.ID = target.ID & "Panel"
            panel.UpdateMode = UpdatePanelUpdateMode.Conditional
            panel.RenderMode = renderMode
            Dim container As Control = target.Parent
            Dim index As Integer = container.Controls.IndexOf(target)
            container.Controls.Remove(target)
            container.Controls.AddAt(index, panel)
            panel.ContentTemplateContainer.Controls.Add(target)
            Return panel
        End Function

        Private Sub UpdateListedPanels(sender As Object, e As EventArgs)
            Dim source As String = ScriptManager.GetCurrent(Page).AsyncPostBackSourceElementID
            For Each setting As AjaxSetting In AjaxSettings
                If setting.AjaxControlID = source Then
                    For Each updated As AjaxUpdatedControl In setting.UpdatedControls
                        panels(updated.ControlID).Update()
                    Next
                End If
            Next
        End Sub

    End Class

End Namespace
