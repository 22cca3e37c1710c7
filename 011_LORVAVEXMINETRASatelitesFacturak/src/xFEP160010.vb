' Adds no members to class xFEP160010; the file only imports the DevExpress editors namespace.
Imports DevExpress.XtraEditors

Public Class xFEP160010

End Class
