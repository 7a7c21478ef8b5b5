/* pending.c: entry points of the stand-in X9 engine (see ax9lib.h) that part 2 fills; until
 * then each answers X9_NOTIMPL, whose text ax9MessageText gives. */
#include "x9rec.h"

int ax9PrintReady(const char *inputFileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9PrintReadyEx(const char *inputFileName, X9Parameters *param, X9Parameters2 *param2)
{
    return X9_NOTIMPL;
}

int ax9ExchangeReady3(const char *inputFileName, X9Parameters *param, X9Parameters2 *param2)
{
    return X9_NOTIMPL;
}

int ax9NotCorrectablePickListEx(const char *fileName, X9Parameters *param, int correctType)
{
    return X9_NOTIMPL;
}

int ax9ItemsInFile(X9Parameters *param, const char *fileName, int *items, int *cashLetters, int *records, int64_t *amount)
{
    return X9_NOTIMPL;
}

int ax9TypeTest(const char *fileName, X9Parameters *param, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9BalanceFileEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2)
{
    return X9_NOTIMPL;
}

int ax9TestBalanceFileEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2)
{
    return X9_NOTIMPL;
}

int ax9Read937Write937MergeCLEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9Read937Write937MergeBUEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9Read937Write937LimitBU(const char *fileName, X9Parameters *param, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9Read937EndorseEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9EndorseParameters *endorse, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9TemplateEx(const char *fileName, const char *logFileName, X9Parameters *param, X9Parameters2 *param2, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9Read937WriteCsvEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2)
{
    return X9_NOTIMPL;
}

int ax9ReadCsvWrite937Ex(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9Read937WriteNsfBlob(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9Read937WriteNsfSit(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9Read937WriteNsfMit(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9ReadNsfSitWrite937(const char *inputFileName, X9Parameters *param, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9Verify937WriteNsfBlob(const char *fileName, int mode, int processes, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9Read937Write180(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9Read937WriteSOP(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9Read937WriteMal(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9ReadMalWrite937(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9CopyItem(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9DeleteItem(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9SelectList937(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9SelectItem937(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9SelectListCsv(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9SelectItemCsv(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9Append937(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9Prepend937(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9AppendCsv(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9PrependCsv(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9FindPick(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9GetField(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9SetField(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9SetAll(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9LoadTOC(const char *fileName, X9Parameters *param, int *tocCount, uintptr_t *hTocData)
{
    return X9_NOTIMPL;
}

int ax9GetFieldTOC(const char *fileName, X9Parameters *param, int tocCount, uintptr_t hTocData)
{
    return X9_NOTIMPL;
}

int ax9UnLoadTOC(uintptr_t hTocData)
{
    return X9_NOTIMPL;
}

int ax9SplitBundle(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9SplitCashLetter(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9Merge(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9MergeFiles(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9Sort(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9SortPayor(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9SortBofd(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9SortBofdAccount(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9GroupAccount(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9SortMicr(const char *fileName, X9Parameters *param, X9MicrSortOrder *sort)
{
    return X9_NOTIMPL;
}

int ax9SortItems(const char *fileName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9CutterSortEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2)
{
    return X9_NOTIMPL;
}

int ax9SortDups(const char *fileName, X9Parameters *param, int *duplicateCount, int startItem, X9ParametersExtra *extra)
{
    return X9_NOTIMPL;
}

int ax9SortDupsWithoutAmount(const char *fileName, X9Parameters *param, int *duplicateCount, int startItem, X9ParametersExtra *extra)
{
    return X9_NOTIMPL;
}

int ax9DupFileTest(const char *fileName, const char *histName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9DupFileTestAdd(const char *fileName, const char *histName, X9Parameters *param)
{
    return X9_NOTIMPL;
}

int ax9Return(const char *fileName, X9Parameters *param, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9ReturnList(const char *fileName, X9Parameters *param, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9ReturnItem(const char *fileName, X9Parameters *param, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9ReturnFindList(const char *fileName, X9Parameters *param, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9ReturnToForward(const char *fileName, X9Parameters *param, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9ReturnToForwardList(const char *fileName, X9Parameters *param, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9ReturnToForwardItem(const char *fileName, X9Parameters *param, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9ReturnToForwardFindList(const char *fileName, X9Parameters *param, X9Conversions *conversions)
{
    return X9_NOTIMPL;
}

int ax9MicrParseold(const char *source, const char *char_translator, char *auxOnus, char *epc, char *route, char *onus, char *amount)
{
    return X9_NOTIMPL;
}

int ax9MicrParse(const char *source, const char *char_translator, char *auxOnus, char *epc, char *route, char *onus, char *amount)
{
    return X9_NOTIMPL;
}

int ax9AccountParse(X9Parameters *param, char *onusField, int nSizeOnus, char *auxOnusField, int nSizeAux, char *accountField, int nSizeAccount, char *notAccountField, int nSizeNotAccount, int *accountType, int nSizeAccountType)
{
    return X9_NOTIMPL;
}
