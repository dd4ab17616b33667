' Replacement for the ExcelDataReader 2.x API (namespace Excel), handing on to ExcelDataReader 3.6.
