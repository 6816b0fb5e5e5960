// Stand-in for the Matrix dongle API: no dongle is attached to this machine, so every dongle call reports none.

/// <summary>Dongle calls of the Matrix API; without a dongle they return the error -1 and leave data unchanged.</summary>
public static class Matrix
{
    public const short KeinDongle = -1;

    public static short Init_MatrixAPI() { return 0; }

    public static short Release_MatrixAPI() { return 0; }

    public static short Dongle_Count(int port) { return 0; }

    public static int Get_Dongle_SerNr() { return KeinDongle; }

    public static int Read_Dongle_Data(int index) { return KeinDongle; }

    public static short Dongle_EncryptData(int serNr, int[] data, short count, short port) { return KeinDongle; }
}

/// <summary>The application side of the dongle check: TEA encryption of the first two values with a 128-bit key.</summary>
public static class MxTea
{
    public static void MxApp_Encrypt(int[] data, int[] key)
    {
        unchecked
        {
            uint v0 = (uint)data[0], v1 = (uint)data[1], sum = 0, delta = 0x9E3779B9;
            uint k0 = (uint)key[0], k1 = (uint)key[1], k2 = (uint)key[2], k3 = (uint)key[3];
            for (int i = 0; i < 32; i++)
            {
                sum += delta;
                v0 += ((v1 << 4) + k0) ^ (v1 + sum) ^ ((v1 >> 5) + k1);
                v1 += ((v0 << 4) + k2) ^ (v0 + sum) ^ ((v0 >> 5) + k3);
            }
            data[0] = (int)v0;
            data[1] = (int)v1;
        }
    }
}
