Imports system.data.SqlClient
Imports system.IO
Partial Friend Class clsDBScheduled_Items
End Class
