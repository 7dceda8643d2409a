namespace CheckASPLicenseManaged
{
    public class ClassLib
    {
        public uint GetASPHostIDM()
        {
            return Module.GetASPHostID();
        }

        public void ShutdownASPLicenseM()
        {
            Module.ShutdownASPLicense();
        }

        unsafe public int SynchronizeAccessLog(uint* accessCode, uint* parity)
        {
            if (accessCode != null && parity != null)
            {
                int vy;
                uint adjustedT;

                vy = Module.time(null) - 86400;
                adjustedT = (uint)vy;

                *accessCode = adjustedT;
                *parity = Module.GetChecksum(adjustedT);

                return 0;
            }
            else
            {
                return -1;
            }

        }
    };
}
