''' <summary>
''' Each editor reports IsInputValid and builds its message from its controls in CreateMessage.
''' </summary>
Public Interface IMessageEditor

    Function CreateMessage() As Messages.Message
    Function IsInputValid() As Boolean

End Interface
