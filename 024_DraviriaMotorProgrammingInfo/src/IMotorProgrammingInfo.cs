using System.Windows.Forms;
using Draviria.MotorProgrammingCommon;

namespace Draviria.MotorProgrammingInfo
{
    /// <summary>
    /// The drive program (user program in the drive) of a device DTM: implemented by the inverter DTM
    /// (014 FdtInterfaceImpl), called by 007 DtmProxy, 013 DeviceAddingWindow and the 019 program editor.
    /// </summary>
    public interface IMotorProgrammingInfo
    {
        string ProgramStatus { get; set; }
        bool DeviceAlarm { get; set; }
        double FrequencyMonitorValue { get; set; }
        long DrivingRunStatus { get; set; }
        long InputStatus { get; set; }
        long OutputStatus { get; set; }
        long SoftLock { get; set; }
        long TripPoint { get; set; }
        short TaskMax { get; }
        /// <summary>Message asked before the drive's mode is changed.</summary>
        string ModeChangeCheck { get; }

        ProgrammingInfo GetProgrammingInfo();
        bool DownloadProgram(string invokeId, PrgCodeDataTbl prgcode);
        void DownloadProgramEnding(DialogResult dlgrslt);
        bool UploadProgram(string invokeId);
        PrgCodeDataTbl GetUploadProgram();
        bool ProgramEepromRequest(string invokeId, short cmd);
        bool ProgramRunRequest(short cmd);
        bool GetProgramRunStatus(ref ProgramRunStatus prgrunstatus);
        /// <summary>cmd 0 asks the password state, 1 sets a password, 2 releases it; status gets the drive's answer.</summary>
        bool SetPassword(short cmd, string passwd, out short status);
        /// <summary>Percent done of the running download; status gets the service state.</summary>
        int GetDownloadStatus(out short status);
        int GetUploadStatus(out short status);
        void SetCancelRequest();
        bool CancelRequestStatus { get; set; }
        bool CheckProgramSupport();
    }
}
