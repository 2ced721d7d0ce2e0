''' <summary>
''' Shared functions build the user-facing text for an external calendar check dialog, its help
''' text, and a help window title. None of them declares a return type, so each returns Object
''' holding a String.
''' </summary>
Public Class Messages

    Public Shared Function ExtApptMessageDialog()

        ' Lines are broken with Environment.NewLine, so the line break sequence follows the
        ' running platform.
        Return "These appointments were not found in the current external calendar." _
               & Environment.NewLine _
               & "To remove from MibeRex select and Delete." _
               & Environment.NewLine _
               & "Click Close to stop checking external calendar this session."

    End Function

    Public Shared Function HelpMessageDialog()

        ' Sentences continue across the concatenated pieces, and only the Environment.NewLine
        ' calls break lines; the doubled one leaves a blank line before the button descriptions.
        Return "These appointments are in MibeRex, but not in the current external calendar." _
               & "  There are several reasons" _
               & Environment.NewLine _
               & "this can happen including deleting the appointments from the external calendar or using" _
               & " a different computer." _
               & Environment.NewLine _
               & Environment.NewLine _
               & "Delete – Select if you deleted the appointments from the external calendar and want" _
               & " to remove appointments from Scheduler." _
               & Environment.NewLine _
               & "Close – Select if you didn’t delete the appointments from the external calendar or" _
               & " just want to close this box until next login." _
               & Environment.NewLine _
               & "Ignore – Right click and Ignore if you did delete the appointment from the external" _
               & " calendar, but want to keep the appointment in Scheduler."

    End Function

    Public Shared Function HelpTitle()
        Dim sTitle As String
        ' TaxYearSet is expected to be two digits, e.g. "19" gives "Belritec 2019 - Help".
        sTitle = "Belritec 20" & ApplicationState.TaxYearSet & " - " & "Help"
        Return sTitle
    End Function

End Class
