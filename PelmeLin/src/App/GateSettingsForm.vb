' Declares an empty class visible only inside its own assembly.
Namespace App
Friend Class GateSettingsForm

End Class
End Namespace
