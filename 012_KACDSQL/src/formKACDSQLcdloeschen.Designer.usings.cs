using Pervasive.Data.SqlClient;
