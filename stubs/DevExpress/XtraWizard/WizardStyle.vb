' Stand-in for DevExpress.XtraWizard.WizardStyle.
Namespace DevExpress.XtraWizard
    Public Enum WizardStyle
        Wizard97
        WizardAero
    End Enum
End Namespace
