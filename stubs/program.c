/* Stand-in for the Windows shell (Explorer.exe) and for the game (age2_x1.exe): a native program,
   so that Mono names its process after its file. It runs until a signal ends it, as the shell does
   when it is ended and the game does when its player quits. */
#include <unistd.h>

int main(void)
{
    for (;;)
        pause();
}
