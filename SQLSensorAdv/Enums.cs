namespace SQLSensorAdv
{
    /// <summary>
    /// The database client SQLConnector opens (the -server parameter, case ignored).
    /// </summary>
    public enum ServerType
    {
        MSSQL,
        Oracle,
        MySQL,
        PostgreSQL,
        OleDB
    }

    /// <summary>
    /// How a channel's selector picks its value from the returned tables (-selectvalue).
    /// </summary>
    public enum SelectValue
    {
        /// <summary>The column number in the first row of the first table.</summary>
        ColumnID,
        /// <summary>The column of that name in the first row of the first table that has it.</summary>
        ColumnName,
        /// <summary>The first column of the row with that number in the first table.</summary>
        RowNumber,
        /// <summary>The second column of the row whose first column holds the selector.</summary>
        KeyValue
    }

    /// <summary>
    /// Whether the statements return data to read (-querytype).
    /// </summary>
    public enum QueryType
    {
        PullData,
        ChangeDB
    }

    /// <summary>
    /// Whether the statements run in one transaction, and how it ends (-transaction).
    /// </summary>
    public enum UseTransaction
    {
        None,
        Commit,
        Rollback
    }
}
