''' <summary>
''' Receives the messages of an Observable. msg takes the codes of commandName.
''' </summary>
Public Interface Observer

    Sub update(ByVal from As Observable, ByVal msg As Integer, ByVal data As Integer)

End Interface
