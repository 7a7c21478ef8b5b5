/*
 * Stand-in for the Windows theme API (uxtheme). Not the Windows library: a plain native library
 * that exports the one function the program calls at start, SetThemeAppProperties, so that Mono
 * finds it beside X9Qualifier.exe. A Linux desktop draws its own window frames and controls, so
 * the flags have no use here and are ignored.
 */

void SetThemeAppProperties(unsigned int flags)
{
    (void)flags;
}
