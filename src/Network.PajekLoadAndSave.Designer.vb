Partial Class Network
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtNodeInfo As System.Windows.Forms.TextBox
    Friend WithEvents mnuShowExtraTextOnNodeClick As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNameNodesAlphabetically As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChangePixelsPerInch As System.Windows.Forms.MenuItem
    Friend WithEvents mnuArrowsCanHaveDifferentColors As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAssumeSymmetricNetworkForArrowColours As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPreventArrowOverlap As System.Windows.Forms.MenuItem
    Friend WithEvents mnuArrowChangeColour As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem35 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddTitle As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddKey As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveKey As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditKeyEntry As System.Windows.Forms.MenuItem
End Class
