' Lists licensing states: None, Licensed, Trial and TrialExpired.
Imports Dalletro.Forms.Widgets
Namespace Global.Dalletro.Forms.Licensing
    Public Enum LicensingStatus
        None
        Licensed
        Trial
        TrialExpired
    End Enum
End Namespace
