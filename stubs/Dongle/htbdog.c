/* Stand-in for the htbdog.dll dongle driver (Check_Dog, Read_Dog) that basProtect declares.
   No dongle exists here: both calls report through RetCode that no key is present. */
#define DOG_NOT_FOUND 20001

int Check_Dog(int cascade, int password, int *retCode)
{
    *retCode = DOG_NOT_FOUND;
    return DOG_NOT_FOUND;
}

int Read_Dog(int cascade, int password, int addr, int bytes, unsigned char *data, int *retCode)
{
    *retCode = DOG_NOT_FOUND;
    return DOG_NOT_FOUND;
}
