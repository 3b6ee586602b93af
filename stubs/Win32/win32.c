/* Stand-in for the Windows system libraries (user32, kernel32, shell32, winmm, netapi32) whose
 * functions part NORMENIA declares with Declare/DllImport. The host operating system is not Windows:
 * each function answers what Windows answers when it finds nothing or fails (no window, no drive,
 * no firmware table, no time server), so that the program's own lines run as written. Built by
 * App.vbproj into libwin32.so; NORMENIA.exe.config maps the DLL names to it. */
#include <stdint.h>

/* user32 */
int FindWindow(const char *className, const char *windowName) { return 0; }
int ShowWindow(int hWnd, int nCmdShow) { return 0; }
int SendMessageA(int hWnd, int msg, int wParam, void *lParam) { return 0; }
int SetWindowPos(int hWnd, int hWndInsertAfter, int x, int y, int cx, int cy, int flags) { return 0; }
int DestroyWindow(int hWnd) { return 0; }
void *SetParent(void *hWndChild, void *hWndNewParent) { return 0; }
int SetForegroundWindow(void *hWnd) { return 0; }

/* kernel32 */
int GetComputerNameA(char **buffer, int *size) { return 0; }
int GetVolumeInformationA(char **root, char **volumeName, int volumeNameSize, int *serial,
                          int *maxComponentLength, int *flags, char **fileSystemName, int fileSystemNameSize) { return 0; }
int Wow64DisableWow64FsRedirection(int64_t *oldValue) { return 0; }
int Wow64EnableWow64FsRedirection(int64_t *oldValue) { return 0; }
int Wow64RevertWow64FsRedirection(void *oldValue) { return 0; }
int GetSystemFirmwareTable(int provider, int tableId, void *buffer, int bufferSize) { return 0; }
int GetDriveTypeA(const char *rootPath) { return 1; /* DRIVE_NO_ROOT_DIR */ }
unsigned int SetLocalTime(void *systemTime) { return 0; }

/* shell32: a value of 32 or less is an error (2: file not found). */
int64_t ShellExecuteA(int64_t hWnd, const char *operation, const char *file, const char *parameters,
                      const char *directory, int64_t showCmd) { return 2; }

/* winmm */
int64_t PlaySoundA(const char *name, int64_t module, int64_t flags) { return 0; }

/* netapi32: 53 is ERROR_BAD_NETPATH. */
int NetRemoteTOD(const void *server, void **buffer) { *buffer = 0; return 53; }
int NetApiBufferFree(void *buffer) { return 0; }
