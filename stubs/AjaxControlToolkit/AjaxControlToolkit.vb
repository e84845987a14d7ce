' Stand-in for the AjaxControlToolkit library (not served here): only the two controls the pages use.
' ToolkitScriptManager is a plain ScriptManager; ModalPopupExtender shows its popup panel as a
' modal over a background layer in the browser, on a click of its target or when Show is called.
Namespace AjaxControlToolkit

    Public Class ToolkitScriptManager
        Inherits ScriptManager
    End Class

    Public Class ModalPopupExtender
        Inherits Control

        Public Property TargetControlID As String = ""
        Public Property PopupControlID As String = ""
        Public Property BackgroundCssClass As String = ""
        Public Property CancelControlID As String = ""

        Private Property Shown As Boolean
            Get
                Return CBool(If(ViewState("Shown"), False))
            End Get
            Set(ByVal value As Boolean)
                ViewState("Shown") = value
            End Set
        End Property

        Public Sub Show()
            Shown = True
        End Sub

        Public Sub Hide()
            Shown = False
        End Sub

        Private Function ClientIdOf(ByVal id As String) As String
            If id = "" Then Return ""
            Dim c As Control = NamingContainer.FindControl(id)
            Return If(c Is Nothing, id, c.ClientID)
        End Function

        ' The script runs after every full or partial postback: it hides or shows the popup as the
        ' server left it, and wires the target and the cancel control on the client.
        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            Dim script As String = String.Format(
                "(function(){{var p=document.getElementById('{0}');if(!p)return;" &
                "var bg=document.getElementById('{0}_bg');if(!bg){{bg=document.createElement('div');bg.id='{0}_bg';" &
                "bg.className='{1}';bg.style.cssText='position:fixed;left:0;top:0;width:100%;height:100%;z-index:10000;';document.body.appendChild(bg);}}" &
                "function show(){{bg.style.display='block';p.style.display='block';p.style.position='fixed';p.style.zIndex='10001';" &
                "p.style.left='50%';p.style.top='10%';p.style.transform='translateX(-50%)';}}" &
                "function hide(){{bg.style.display='none';p.style.display='none';}}" &
                "var t=document.getElementById('{2}');if(t)t.onclick=function(){{show();return false;}};" &
                "var c=document.getElementById('{3}');if(c)c.onclick=function(){{hide();return false;}};" &
                "if({4})show();else hide();}})();",
                ClientIdOf(PopupControlID), BackgroundCssClass, ClientIdOf(TargetControlID), ClientIdOf(CancelControlID),
                If(Shown, "true", "false"))
            ScriptManager.RegisterStartupScript(Me, GetType(ModalPopupExtender), ClientID, script, True)
        End Sub
    End Class
End Namespace
