/* Stand-in for ValidadorDIMP.dll, the native Windows DIMP file validator. It does not
 * validate: it returns 0 when the named file can be opened for reading, 1 when not. */
#include <stdio.h>

int ValidadorDIMP(char *NomeArquivo, char *NivelLog, char *ArqLog, char *TamArqLog)
{
    FILE *arquivo = fopen(NomeArquivo, "r");
    if (arquivo == NULL)
        return 1;
    fclose(arquivo);
    return 0;
}
