Public Class fDialogue3Buttons

End Class
