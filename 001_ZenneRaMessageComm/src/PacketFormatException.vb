''' <summary>
''' Base for packet structure errors. It derives from Exception, not BinaryFormatException.
''' </summary>
Public Class PacketFormatException
  Inherits Exception

  ' Constructors
  Public Sub New(ByRef Msg As String)
    ' ByRef is never written back here, so literals and expressions can be passed.
    MyBase.New(Msg)
  End Sub

  Public Sub New(ByRef Msg As String, ByRef InnerException As Exception)
    MyBase.New(Msg, InnerException)
  End Sub
End Class

' Thrown when there is something wrong with a packet that didn't cause a parse fail or if there
' is some other kind of error with the structure of the packet (e.g. the length parameter doesn't match
' the actual data).
Public Class PacketNotWellFormedException
  Inherits PacketFormatException

  ' Constructors
  Public Sub New(ByRef Msg As String)
    MyBase.New(Msg)
  End Sub

  Public Sub New(ByRef Msg As String, ByRef InnerException As Exception)
    MyBase.New(Msg, InnerException)
  End Sub
End Class

' Thrown when a packet parameter or payload is invalid
Public Class PacketParameterInvalidException
  Inherits PacketFormatException

  ' Constructors
  Public Sub New(ByVal Msg As String)
    MyBase.New(Msg)
  End Sub

  Public Sub New(ByVal Msg As String, ByVal InnerException As Exception)
    MyBase.New(Msg, InnerException)
  End Sub
End Class
