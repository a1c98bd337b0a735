/* Stand-in for DllInscE32.dll, the native Windows library of state registration (IE) check
 * digits. It does not hold each state's rule: it only checks that the IE is all digits and
 * that the UF has two characters. Returns 0 when both hold, 1 otherwise. */
#include <ctype.h>
#include <string.h>

short ConsisteInscricaoEstadual(const char *IE, const char *UF)
{
    for (; *IE != '\0'; IE++)
        if (!isdigit((unsigned char)*IE))
            return 1;
    return strlen(UF) == 2 ? 0 : 1;
}
