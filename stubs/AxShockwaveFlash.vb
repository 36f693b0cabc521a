' Stand-in for the Shockwave Flash ActiveX player, which is not to be had here (no COM, no Flash player). In place
' of the movie it shows the movie's path, a box for the ExternalInterface request that the movie would send, a
' button that raises FlashCall with that request, and the value last handed to SetReturnValue.
Namespace Global.AxShockwaveFlashObjects

  Public Class _IShockwaveFlashEvents_FlashCallEvent
    Public request As String

    Public Sub New(ByVal request As String)
      Me.request = request
    End Sub
  End Class

  Public Delegate Sub _IShockwaveFlashEvents_FlashCallEventHandler(ByVal sender As Object, ByVal e As _IShockwaveFlashEvents_FlashCallEvent)

  Public Class AxShockwaveFlash
    Inherits UserControl
    Implements ComponentModel.ISupportInitialize

    Public Event FlashCall As _IShockwaveFlashEvents_FlashCallEventHandler
    Public OcxState As AxHost.State
    Private ReadOnly MovieLabel As New Label With {.Dock = DockStyle.Top}
    Private ReadOnly Request As New TextBox With {.Name = "Request", .Multiline = True, .Height = 80, .Dock = DockStyle.Top}
    Private ReadOnly Send As New Button With {.Name = "Send", .Text = "FlashCall", .Dock = DockStyle.Top}
    Private ReadOnly Returned As New Label With {.Name = "Returned", .Dock = DockStyle.Fill}

    Public Sub New()
      Controls.AddRange({Returned, Send, Request, MovieLabel})
      AddHandler Send.Click, Sub() RaiseEvent FlashCall(Me, New _IShockwaveFlashEvents_FlashCallEvent(Request.Text))
    End Sub

    Public Property Movie As String
      Get
        Return MovieLabel.Text
      End Get
      Set(ByVal value As String)
        MovieLabel.Text = value
      End Set
    End Property

    Public Sub SetReturnValue(ByVal value As String)
      Returned.Text = value
    End Sub

    Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
    End Sub
  End Class

End Namespace
