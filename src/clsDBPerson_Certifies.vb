Imports system.data.SqlClient
Imports system.IO
Partial Friend Class clsDBPerson_Certifies
End Class
