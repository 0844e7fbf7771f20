Namespace Report
End Namespace
