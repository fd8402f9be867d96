// Stand-in for ADO (ADODB): the enums and interfaces the callers name, with ADO's numbers.
using System.Reflection;
namespace ADODB
{
    public enum DataTypeEnum
    {
        adSmallInt = 2, adInteger = 3, adSingle = 4, adDouble = 5, adDate = 7, adBSTR = 8, adBoolean = 11,
        adVariant = 12, adUnsignedTinyInt = 17, adBigInt = 20, adGUID = 72, adChar = 129, adWChar = 130,
        adNumeric = 131, adDBDate = 133, adDBTime = 134, adDBTimeStamp = 135, adPropVariant = 138,
        adVarChar = 200, adLongVarChar = 201, adVarWChar = 202, adLongVarWChar = 203, adVarBinary = 204,
        adLongVarBinary = 205, adArray = 0x2000
    }
    public enum CursorLocationEnum { adUseNone = 1, adUseServer = 2, adUseClient = 3, adUseClientBatch = 3 }
    public enum CursorTypeEnum { adOpenUnspecified = -1, adOpenForwardOnly = 0, adOpenKeyset = 1, adOpenDynamic = 2, adOpenStatic = 3 }
    public enum LockTypeEnum { adLockUnspecified = -1, adLockOptimistic = 3 }
    public enum CommandTypeEnum { adCmdText = 1, adCmdStoredProc = 4, adCmdUnknown = 8 }
    public enum ExecuteOptionEnum { adExecuteNoRecords = 128 }
    public enum StreamTypeEnum { adTypeBinary = 1, adTypeText = 2 }
    public enum ObjectStateEnum { adStateClosed = 0, adStateOpen = 1 }
    public enum SaveOptionsEnum { adSaveCreateNotExist = 1, adSaveCreateOverWrite = 2 }

    /// <summary>
    /// Error exposes only Description here; an ADO Error also has Number, Source, SQLState and
    /// NativeError.
    /// </summary>
    [DefaultMember("Description")]
    public interface Error { string Description { get; } }
    public interface _ADO { }
    [DefaultMember("ConnectionString")]
    public interface Connection15 : _ADO { string ConnectionString { get; set; } }
}
