/* Stand-in of the Windows DLLs user32.dll and kernel32.dll, which do not exist here.
   Built twice, to libuser32.so and libkernel32.so. There are no native windows and no
   resource DLLs: GetWindowRect fails (returns 0), SetParent and LoadLibraryA return 0. */
#include <stdint.h>

int32_t SetParent(int32_t child, int32_t parent) { return 0; }

int32_t GetWindowRect(int32_t window, void *rect) { return 0; }

int32_t LoadLibraryA(const char *file) { return 0; }
