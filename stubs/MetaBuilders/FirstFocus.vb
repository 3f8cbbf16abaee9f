' A small stand-in for the third-party MetaBuilders control of this name, written from its callers.

Namespace MetaBuilders.WebControls

    ''' <summary>
    ''' Puts the focus on a control when the page loads: the control whose ID is ControlToFocus
    ''' (looked up in this control's naming container), or, when that is empty or not found, the
    ''' form's first text box, password box, text area or list. Renders nothing itself; it adds a
    ''' start-up script to the page's form.
    ''' </summary>
    Public Class FirstFocus
        Inherits Control

        Public Property ControlToFocus() As String
            Get
                Return CStr(ViewState("ControlToFocus")) & ""
            End Get
            Set(ByVal value As String)
                ViewState("ControlToFocus") = value
            End Set
        End Property

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            Dim target As Control = Nothing
            If ControlToFocus.Length > 0 Then target = NamingContainer.FindControl(ControlToFocus)
            Dim script As String
            If target IsNot Nothing Then
                script = "var f=document.getElementById('" & target.ClientID & "');if(f&&f.focus){try{f.focus();}catch(x){}}"
            Else
                script = "var l=document.forms.length>0?document.forms[0].elements:[];for(var i=0;i<l.length;i++){var t=l[i].type;" & _
                    "if(!l[i].disabled&&(t=='text'||t=='password'||t=='textarea'||t=='select-one')){try{l[i].focus();}catch(x){}break;}}"
            End If
            Page.ClientScript.RegisterStartupScript(GetType(FirstFocus), "FirstFocus", script, True)
        End Sub

    End Class

End Namespace
