namespace TeldaRo.Logger
{
    /// <summary>
    /// Weight of a logged line, given to DalnoMex's WriteLoggerFile in the place of the house number.
    /// </summary>
    public enum LoggerLevel : byte
    {
        Debug = 0,
        cMostImportand_Error = 0
    }
}
