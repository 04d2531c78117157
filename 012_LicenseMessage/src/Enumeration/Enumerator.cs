namespace License.Message.Enumeration
{
    /// <summary>
    /// Command enumeration between the ClientServer and 
    /// The Server-Process (GuiExtension) of the calronia license server
    /// </summary>
    public enum Command
    {
        /// <summary>
        /// Not assign command/unknown command
        /// </summary>
        Unknown = 0x0000,

        /// <summary>
        /// Imunerable identification ( followed by \n
        /// </summary>
        WhoAreYou = 0x0001,

        /// <summary>
        /// Responce for Who are You - Command. The response body contains on licensed application at this client
        /// </summary>
        WhoAreYouInformation = 0x0002,

        /// <summary>
        /// Command GetStatus - The CALRONIALicenseManager sends this command to the client for getting the status of the client
        /// </summary>
        GetStatus = 0x0004,

        /// <summary>
        /// Responce to GetStatus Command
        /// </summary>
        StatusInformation = 0x0008,

        /// <summary>
        /// Client send an update status - The CALRONIALicenseManager must update this client
        /// </summary>
        StatusInformationUpdate = 0x0010,
        /// <summary>
        /// An Invalid Requester - no permission to run the program
        /// </summary>
        InvalidRequest = 0x0020,

        /// <summary>
        /// Access granted
        /// </summary>
        AccessGranted = 0X0040,
        /// <summary>
        /// Access denied 
        /// </summary>
        AccessDenied = 0x0080,

        /// <summary>
        /// End seccion
        /// </summary>
        Bye = 0x0100,

        /// <summary>
        /// Remove any session from the list
        /// </summary>
        Remove = 0x0200,

        /// <summary>
        /// Remove Sessions
        /// </summary>
        Removed = 0x0400,

        /// <summary>
        /// A ban signal
        /// </summary>
        Banned = 0x0800,

        /// <summary>
        /// License aquired
        /// </summary>
        License= 0x1000,

        /// <summary>
        /// License information aquired
        /// </summary>
        LicenseInformation= 0x2000,

        /// <summary>
        /// License status information aquired
        /// </summary>
        LicenseStatus= 0x4000,

        /// <summary>
        /// License status information aquired
        /// </summary>
        LicenseStatusInformation = 0x8000,

        /// <summary>
        /// A bit above 0x8000, so it does not fit in 16 bits. Any code that narrows the value to a
        /// short loses it.
        /// </summary>
        ClientStatus = 0x010000,

        ClientStatusInformation = 0x020000,

        /// <summary>
        /// Is send by the Calronia license manager to send license expiration.
        /// </summary>
        LicenseExpired = 0x040000,



    };



    /// <summary>
    /// All applications must have an unique number, which represent in all Calronia based application 
    /// </summary>
    public enum LicenseApplications
    {

        /// <summary>
        /// Values up to 0x40 are single bits. From 0x100 on they are sequential numbers, so only
        /// the lower group can be combined as flags.
        /// </summary>
        Unknown = 0,
        ICTOOLBOX = 0x01,
        CALRONIA_GO = 0x02,
        CALRONIA_STD = 0x04,
        CALRONIA_PRO = 0x08,
        CALRONIA_NC = 0x10,
        SCENEANALYZER = 0x20,
        CALRONIA_DOE = 0x40,

        /// <summary>
        /// Calronia LM Clients - 101
        /// </summary>
        Calronia_LM = 0x100,

        /// <summary>
        /// Calronia License manager 
        /// </summary>
        Calronia_ERP = 0x101,

        /// <summary>
        ///  APP
        /// </summary>
        Calronia_APP = 0x102,

        /// <summary>
        /// Odyssey
        /// </summary>
        Calronia_SA = 0x103,

        /// <summary>
        /// Toolbox
        /// </summary>
        Calronia_TB = 0x104,

        Calronia_CAM = 0x105,

        /// <summary>
        /// DOE
        /// </summary>
        Calronia_DOE = 0x106,

        Calronia_TBC = 0x107,

        /// <summary>
        /// Placeholders from 0x108 to 0x111 that hold numbers in the sequence. Adding a new
        /// application after them avoids shifting values that are already in use.
        /// </summary>
        Calronia_Reserverd01 = 0x108,
        Calronia_Reserverd02 = 0x109,
        Calronia_Reserverd03 = 0x10A,
        Calronia_Reserverd04 = 0x10B,
        Calronia_Reserverd05 = 0x10C,
        Calronia_Reserverd06 = 0x10D,
        Calronia_Reserverd07 = 0x10E,
        Calronia_Reserverd08 = 0x10F,
        Calronia_Reserverd09 = 0x110,
        Calronia_Reserverd10 = 0x111,
        /// <summary>
        /// Kept far above the sequential range so it cannot collide with the reserved numbers.
        /// </summary>
        CalroniaLicenseManager = 0x1000



    };


    /// <summary>
    /// Command enumeration to set client information
    /// </summary>
    public enum ClientsChanged
    {
        Unknown = 0,
        Added =1 ,
        Removed =2
    };

}
