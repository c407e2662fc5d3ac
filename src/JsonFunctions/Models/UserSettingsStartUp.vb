' An empty Newtonsoft.Json object type that serializes to an empty JSON object.
Imports Newtonsoft.Json

Namespace JsonFunctions.Models
<JsonObject>
Public Class UserSettingsStartUp

End Class

End Namespace
