/* Stand-in for Windows' user32.dll: only MessageBeep, which TaskDialog calls for its standard
   icons. Mono loads it as libuser32.so from the program's folder. There is no system beep
   here, so it plays nothing and reports success, as MessageBeep does. */
int MessageBeep(unsigned int type)
{
    (void)type;
    return 1;
}
