// Stand-in for DiscUtils.Complete (the package is not served): registers the DiscUtils modules of this build
// (the core's partition tables and raw disks, the FAT, VHD and XVA stand-ins) with DiscUtils.Core.
namespace DiscUtils.Complete
{
    public static class SetupHelper
    {
        public static void SetupComplete()
        {
            Setup.SetupHelper.RegisterAssembly(typeof(VirtualDisk).Assembly);
            Setup.SetupHelper.RegisterAssembly(typeof(Fat.FatFileSystem).Assembly);
            Setup.SetupHelper.RegisterAssembly(typeof(Vhd.DiskFactory).Assembly);
            Setup.SetupHelper.RegisterAssembly(typeof(Xva.VirtualMachine).Assembly);
        }
    }
}
