Partial Class Form_NfBox
End Class
