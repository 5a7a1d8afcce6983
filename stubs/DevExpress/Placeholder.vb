Namespace DevExpress.Utils
End Namespace
