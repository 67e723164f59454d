' Declares a button field on the form with WithEvents, so other methods can handle its events
' through Handles clauses.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnRanking As System.Windows.Forms.Button

End Class
