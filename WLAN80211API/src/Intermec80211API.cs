/*
 * Exposes a native 802.11 radio library to managed code through constants and extern methods that
 * forward directly to exports of the DLL named by DllName. Each call returns a UInt32 status, and
 * any data comes back through ref parameters or StringBuilder buffers. That status can be tested
 * against ERROR_SUCCESS and the ERR_ codes declared here. The int constants give names to the
 * enumeration values of the radio settings. The class holds no fields beyond constants, so it
 * keeps no state between calls.
 */
using System;
using System.Text;

namespace WLAN._80211API
{
    public class Intermec80211API
    {
        /// <summary>
        /// This has to stay a const because DllImport attribute arguments must be compile-time
        /// constants, and every import below refers to it, so changing it retargets them all at
        /// once.
        /// </summary>
        public const string DllName = "80211API.dll";

        /// <summary>
        /// Both RSSI limits are two's-complement bit patterns stored in a uint: read as a signed
        /// 32-bit value, this one is -135 and RSSI_MAX_VALUE is -15.
        /// </summary>
        public const uint RSSI_MIN_VALUE = 0xFFFFFF79;
        public const uint RSSI_MAX_VALUE = 0xFFFFFFF1;

        public const int ERROR_SUCCESS = 0;
        public const int MAC_ADDR_LEN = 6;
        public const int SSID_LEN = 32;
        public const int MAX_NDIS_DEVICE_NAME_LEN = 256;

        /// <summary>
        /// Every ERR_ code has 0xC000 in its high word. After 0xC0000009 the next code is
        /// 0xC0000010, so the low digits count like decimal, and codes should be matched by name
        /// rather than computed as an offset from a base.
        /// </summary>
        public const uint ERR_ON_CREATE_FILE = 0xC0000001;
        public const uint ERR_ON_OPEN_DEVICE = 0xC0000002;
        public const uint ERR_CONNECT_FAILED = 0xC0000003;
        public const uint ERR_QUERY_FAILED = 0xC0000004;
        public const uint ERR_FUNCTION_DEPRECIATED = 0xC0000005;
        public const uint ERR_ZERO_CONFIG_ENABLED = 0xC0000006;
        public const uint ERR_ZERO_CONFIG_CHANGE_FAILED = 0xC0000007;
        public const uint ERR_CANT_SET_WHILE_ZERO_CONFIG_ENABLED = 0xC0000008;
        public const uint ERR_NOT_IMPLEMENTED = 0xC0000009;
        public const uint ERR_CANT_SET_WHILE_ZERO_CONFIG_DISABLED = 0xC0000010;
        public const uint ERR_SCANLIST_EXHAUSTED = 0xC0000011;
        public const uint ERR_SUPPLICANT = 0xC0000012;
        public const uint ERR_SERVICE_MANAGER_FAILURE = 0xC0000013;
        public const uint ERR_SERVICE_OPEN_FAILURE = 0xC0000014;
        public const uint ERR_SERVICE_CONTROL_FAILURE = 0xC0000015;
        public const uint ERR_CANNOT_LOCATE_802_PM = 0xC0000016;
        public const uint ERR_CANNOT_FIND_802_PM_EXPORTS = 0xC0000017;
        public const uint ERR_COULD_NOT_SET_ACTIVE_PROFILE = 0xC0000018;
        public const uint ERR_DATA_ACQ_FAILED = 0xC0000019;
        public const uint ERR_ERROR_SUCCESS_INVALID_DATA = 0xC0000020;
        public const uint ERR_FAILED_NDIS_BIND_WAIT = 0xC0000021;
        public const uint ERR_DEVICE_ENUM_TERM_ABNORMAL = 0xC0000022;
        public const uint ERR_SERVICE_CTL_FAILURE = 0xC0000023;

        /// <summary>
        /// Each group of int constants that follows restarts its numbering at its own base, so the
        /// same number means different things in different groups and is only meaningful next to
        /// the setting it describes.
        /// </summary>
        public const int NDIS_NET_TYPE_FH = 0;
        public const int NDIS_NET_TYPE_DS = 1;
        public const int NDIS_NET_TYPE_UNDEFINED = 2;

        public const int NDIS_POWER_LEVEL_63 = 0;
        public const int NDIS_POWER_LEVEL_30 = 1;
        public const int NDIS_POWER_LEVEL_15 = 2;
        public const int NDIS_POWER_LEVEL_5 = 3;
        public const int NDIS_POWER_LEVEL_1 = 4;
        public const int NDIS_POWER_LEVEL_UNKNOWN = 5;

        /// <summary>
        /// Diversity takes 0 here, so a zero antenna value selects diversity rather than meaning
        /// that no antenna is set.
        /// </summary>
        public const int ANT_PRIMARY = 1;
        public const int ANT_SECONDARY = 2;
        public const int ANT_DIVERSITY = 0;

        public const int NDIS_NET_MODE_IBSS = 0;
        public const int NDIS_NET_MODE_ESS = 1;
        public const int NDIS_NET_AUTO_UNKNOWN = 2;
        public const int NDIS_NET_MODE_UNKNOWN = 3;

        /// <summary>
        /// These values continue the network-type numbering begun by NDIS_NET_TYPE_FH through
        /// NDIS_NET_TYPE_UNDEFINED, leaving 3 unused.
        /// </summary>
        public const int NDIS_NET_TYPE_OFDM_5G = 4;
        public const int NDIS_NET_TYPE_OFDM_2_4G = 5;

        public const int NDIS_RADIO_ASSOCIATED = 0;
        public const int NDIS_RADIO_SCANNING = 1;

        public const int NDIS_RADIO_WEP_ENABLED = 0;
        public const int NDIS_RADIO_WEP_DISABLED = 1;
        public const int NDIS_RADIO_WEP_NOT_SUPPORTED = 2;
        public const int NDIS_RADIO_WEP_ABSENT = 3;

        public const int NDIS_ENCRYPTION_1_ENABLED = 0;
        public const int NDIS_ENCRYPTION_DISABLED = 1;
        public const int NDIS_ENCRYPTION_NOT_SUPPORTED = 2;
        public const int NDIS_ENCRYPTION_1_KEY_ABSENT = 3;
        public const int NDIS_ENCRYPTION_2_ENABLED = 4;
        public const int NDIS_ENCRYPTION_2_KEY_ABSENT = 5;
        public const int NDIS_ENCRYPTION_3_ENABLED = 6;
        public const int NDIS_ENCRYPTION_3_KEY_ABSENT = 7;

        public const int NDIS_RADIO_AUTH_MODE_OPEN = 0;
        public const int NDIS_RADIO_AUTH_MODE_SHARED = 1;
        public const int NDIS_RADIO_AUTH_MODE_AUTO = 2;
        public const int NDIS_RADIO_AUTH_MODE_ERROR = 3;
        public const int NDIS_RADIO_AUTH_MODE_WPA = 4;
        public const int NDIS_RADIO_AUTH_MODE_WPA_PSK = 5;
        public const int NDIS_RADIO_AUTH_MODE_WPA_NONE = 6;

        public const int NDIS_RADIO_POWER_MODE_CAM = 0;
        public const int NDIS_RADIO_POWER_MODE_PSP = 1;
        public const int NDIS_RADIO_POWER_UNKNOWN = 2;
        public const int NDIS_RADIO_POWER_AUTO = 3;
        public const int NDIS_RADIO_POWER_MODE_FAST_PSP = 4;

        public const int NDIS_NETWORK_EAP_MODE_OFF = 0;
        public const int NDIS_NETWORK_EAP_MODE_ON = 1;

        public const int NDIS_MIXED_CELL_OFF = 0;
        public const int NDIS_MIXED_CELL_ON = 1;

        public const int NDIS_SUPP_LOGGING_ON = 4;
        public const int NDIS_SUPP_LOGGING_OFF = 5;

        public const int INTERMEC_PACKET_DRIVER = 0;
        public const int NDISUIO_PACKET_DRIVER  = 1;

        /// <summary>
        /// Passing by ref lets the native side write the speed into the caller's variable, while
        /// the return value carries only the status.
        /// </summary>
        [System.Runtime.InteropServices.DllImport(Intermec80211API.DllName)]
        public static extern UInt32 GetLinkSpeed(ref int speed);

        [System.Runtime.InteropServices.DllImport(Intermec80211API.DllName)]
        public static extern UInt32 GetRSSI(ref ulong rssi);

        /// <summary>
        /// A StringBuilder is marshaled as a writable buffer the size of its Capacity, using the
        /// default ANSI character set, so the caller must give it enough capacity before the call.
        /// The same applies to GetBSSID, GetSSID and GetRadioIpAddress.
        /// </summary>
        [System.Runtime.InteropServices.DllImport(Intermec80211API.DllName)]
        public static extern UInt32 GetMac(StringBuilder mac);

        [System.Runtime.InteropServices.DllImport(Intermec80211API.DllName)]
        public static extern UInt32 GetBSSID(StringBuilder bssid);

        [System.Runtime.InteropServices.DllImport(Intermec80211API.DllName)]
        public static extern UInt32 GetAssociationStatus(ref ulong associationStatus);

        [System.Runtime.InteropServices.DllImport(Intermec80211API.DllName)]
        public static extern UInt32 GetSSID(StringBuilder ssid);

        [System.Runtime.InteropServices.DllImport(Intermec80211API.DllName)]
        public static extern UInt32 GetRadioIpAddress(StringBuilder ip);

        /// <summary>
        /// Neither RenewDHCP nor RadioDisassociate takes arguments, so the returned status is their
        /// only result.
        /// </summary>
        [System.Runtime.InteropServices.DllImport(Intermec80211API.DllName)]
        public static extern UInt32 RenewDHCP();

        [System.Runtime.InteropServices.DllImport(Intermec80211API.DllName)]
        public static extern UInt32 RadioDisassociate();
    }
}
