Namespace TorriTra.WebControls

    ''' <summary>
    ''' Shows how long the page took, from the start of the request to the moment this control
    ''' renders, e.g. "Page rendered in 0.125 seconds".
    ''' </summary>
    Public Class PageTimerControl
        Inherits Control

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Dim seconds As Double = DateTime.Now.Subtract(Context.Timestamp).TotalSeconds
            writer.Write("<span class=""PageTimer"">Page rendered in " & seconds.ToString("0.000", System.Globalization.CultureInfo.InvariantCulture) & " seconds</span>")
        End Sub

    End Class

End Namespace
