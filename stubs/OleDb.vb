' Stand-in for the Jet OLE DB provider (System.Data.OleDb), handing the SQL on to SQLite.
