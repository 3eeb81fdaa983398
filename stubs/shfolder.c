/* Stand-in for Windows' shfolder.dll under Mono: SHGetFolderPathA, as UserLog.GetFolderPath declares it.
   It answers CSIDL_SYSTEM (0x25) the way Mono's Environment.GetFolderPath(SpecialFolder.System) does, with an
   empty path, so frmMain and CLSLog name the same use-count file; any other folder is refused. */
int SHGetFolderPathA(int hWndOwner, int nFolder, int hToken, int dwReserved, char *lpszPath)
{
    if ((nFolder & 0xFF) != 0x25)
        return 1;
    lpszPath[0] = '\0';
    return 0;
}
