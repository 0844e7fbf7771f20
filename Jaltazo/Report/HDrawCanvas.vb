Namespace Report

End Namespace
