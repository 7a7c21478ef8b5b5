/* ax9lib.h: stand-in for the native X9 engine (ax9lib64.dll), which can't be had.
 * The parameter blocks mirror the C# structs of MelsaRia/X9Lib/Native/X9Structs.cs
 * (sequential, natural alignment; ByValTStr = fixed NUL-terminated char arrays of the sizes in
 * Global.cs; bool = 4-byte int; enum = int), and the prototypes are every entry point that
 * Native/Ax9Lib64.cs declares. */
#ifndef AX9LIB_H
#define AX9LIB_H

#include <stdint.h>

#define X9_MAXPATH 304
#define X9_MAXDATA 3072
#define X9_MAXACCOUNT 20
#define X9_MAXSEQUENCE 16
#define X9_MAXSTRING 304
#define X9_MAX128 128
#define X9_LICBITS 32

/* Returns 0 Go, 1 Stop. */
typedef int (*X9Callback)(int totalItems, int currentItems, int totalStages, int currentStages, const char *desc);

typedef struct {
    char szDestinationRouting[X9_MAX128];
    char szCreatorRouting[X9_MAX128];
    char szCreatorDate[X9_MAX128];
    char szWorkingDir[X9_MAXPATH];
    char szData[X9_MAXDATA];
    char szAuxFileName[X9_MAXPATH];
    char szDestFileName[X9_MAXPATH];
    char szPickFileName[X9_MAXPATH];
    char szReportFileName[X9_MAXPATH];
    char szCashLetterID[X9_MAX128];
    X9Callback callback;
    int eCsvOn;
    int nCashLetter;
    int nBundle;
    int nItem;
    int nRecord;
    int nField;
    int nDataLength;
    int nFileSet;
    int eTiffOutput;
    int bRepair;
    int nUp;
    int nOccurrence;
    int bLogging;
    int bTiffVerify;
    int bFed;
    unsigned char arSequence[X9_MAXSEQUENCE];
    int nVersion61Sour;
    int nVersion61Dest;
    int bConvertImages;
    unsigned char arAccount[X9_MAXACCOUNT];
    int bNonABAtoCredit;
    int nMaxBundleItems;
    int bRepairImages;
    int nRepairThreshold;
    int nMaxImageSize;
} X9Parameters;

typedef struct {
    int Version68Sour;
    int Version68Dest;
    int bUpdateCreditImage;
    char szDepositorDate[X9_MAXSTRING];
    char szDepositorName[X9_MAXSTRING];
    int nXAccountNumber, nYAccountNumber;
    int nXDepositorName, nYDepositorName;
    int nXDepositorDate, nYDepositorDate;
    int nXAmount, nYAmount;
    int nXItemCount, nYItemCount;
    char szDepositorRouting[X9_MAXSTRING];
    int nXDepositorRouting, nYDepositorRouting;
    int bAdd26ForCredit;
    int bAdd28ForCredit;
    int CreditItemTotalScheme;
    int CreditImageTotalScheme;
    int CreditAmountTotalScheme;
    int bCorrectMicr;
    int Reserved[104];
} X9Parameters2;

/* X9CharType: 0 Unknown, 1 Ebcdic, 2 Ascii.  X9ByteOrder: 0 Unknown, 1 Intel, 2 Motorola. */
typedef struct {
    int convertToChar;
    int convertToByte;
    int convertTiffToByte;
} X9Conversions;

typedef struct {
    char szPickFileTwo[X9_MAXPATH];
} X9ParametersExtra;

typedef struct {
    int nSortOrderRoute;
    int nSortOrderAccount;
    int nSortOrderCheck;
    int nSortOrderAmount;
    int nSortOrderSpecial;
} X9MicrSortOrder;

typedef struct {
    char szBankRouting[X9_MAXSTRING];
    char szBankName[X9_MAXSTRING];
    char szDepositorAccountNumber[X9_MAXSTRING];
    char szDepositorName[X9_MAXSTRING];
    double dBottomOffset;
    double dRightOffset;
    double dTextBoxHeight;
    double dTextBoxWidth;
    char szFont[X9_MAXSTRING];
    char szOptions[X9_MAXSTRING];
    int eEndorseType;
} X9EndorseParameters;

typedef struct {
    double dblMinWidth, dblMinHeight, dblMaxWidth, dblMaxHeight;
    double dblFrontBackDiffMaxWidth, dblFrontBackDiffMaxHeight;
    double dblFrontMinDark, dblFrontMaxDark, dblBackMinDark, dblBackMaxDark;
    int nFrontCompressedMinSize, nFrontCompressedMaxSize;
    int nBackCompressedMinSize, nBackCompressedMaxSize;
    int nRouteMinConfidence, nAmountMinConfidence, nAccountMinConfidence, nCheckMinConfidence;
    char szAnalysisFileName[X9_MAXPATH];
    int nUsageMask;
    int nUsageMaskIqa;
    int nPickCount;
    int nTestDecompression;
    int eShouldBeByte;
    int eShouldBeChar;
    int nFrontSpotSizeWidth, nFrontSpotSizeHeight, nFrontSpotsPerInch;
    int nBackSpotSizeWidth, nBackSpotSizeHeight, nBackSpotsPerInch;
    double dblFrontSkew, dblBackSkew;
    double dblFrontCornerUpperLeft, dblFrontCornerLowerLeft, dblFrontCornerUpperRight, dblFrontCornerLowerRight;
    double dblBackCornerUpperLeft, dblBackCornerLowerLeft, dblBackCornerUpperRight, dblBackCornerLowerRight;
    double dblMinWidthPersonal, dblMinHeightPersonal, dblMaxWidthPersonal, dblMaxHeightPersonal;
    int nTreatNonABAasPersonal;
    int nIrdMicrMatchOnly;
    int nTestAllItems;
    int nMinMicrConfidence;
    int nTestMicrUpSideDown;
} X9ExchangeParameters;

typedef struct {
    int bits[X9_LICBITS];
} NativeLicData;

/* Sizes as the C# marshaller lays the structs out on 64-bit. */
_Static_assert(sizeof(X9Parameters) == 5240, "X9Parameters layout");
_Static_assert(sizeof(X9Parameters2) == 1412, "X9Parameters2 layout");
_Static_assert(sizeof(X9EndorseParameters) == 1864, "X9EndorseParameters layout");
_Static_assert(sizeof(X9ExchangeParameters) == 600, "X9ExchangeParameters layout");

/* Version and licence */
int ax9GetFileVersion(char *name, int *major1, int *major2, int *minor1, int *minor2);
int ax9GetAmplibFileVersionInfo(char *name, int *fileVersion, int *major1, int *major2, int *minor1, int *minor2);
int ax9GetLicenseInfo(int *nExpdate, NativeLicData *lic);
int ax9GetAmplibLicenseInfo(NativeLicData *lic);
int ax9GetLicenseAvailability(int product, int *infoType, int infoSize, char *info);
int ax9RoamingUsersAvailable(int nProductCode, int *bRoamingEnvironment, int *nAvailable);
int ax9SecurityEnableAppsFile(const char *fileName, int product, const char *userDefName, uint64_t p1, uint64_t p2);

/* Utility, trace */
int ax9MessageText(int messageNumber, X9Parameters *param);
int ax9SetWorkDir(const char *workDir);
int x9TraceEnable(int state, const char *fileName);
int x9TraceMessage(const char *traceMessage);
int x9TraceError(const char *traceMessage);
int x9BaseFormat(int inFormat);

/* Qualify */
int ax9PrintReadyEx(const char *inputFileName, X9Parameters *param, X9Parameters2 *param2);
int ax9ExchangeReady3(const char *inputFileName, X9Parameters *param, X9Parameters2 *param2);
int ax9ExchangeReady4(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9ExchangeParameters *toughparam);
int ax9NotCorrectablePickList(const char *fileName, X9Parameters *param);
int ax9NotCorrectablePickListEx(const char *fileName, X9Parameters *param, int correctType);
int ax9BadCharCorrectionEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9EndorseParameters *endorse, X9Conversions *conversions);

/* File facts. The C# side declares two overloads of ax9ItemsInFile (amount as double or as
 * Int64); the library only calls the Int64 one, so the export writes an int64_t. */
int ax9ItemsInFile(X9Parameters *param, const char *fileName, int *items, int *cashLetters, int *records, int64_t *amount);
int ax9HeaderInFile(X9Parameters *param, const char *SourceFileName, char *testFileIndicator, char *immediateDestinationRouting,
    char *immediateOriginRouting, char *immediateDestinationName, char *immediateOriginName, char *fileCreationDate,
    char *fileCreationTime, char *fileIdModifier);
int ax9TypeTest(const char *fileName, X9Parameters *param, X9Conversions *conversions);
int ax9BalanceFileEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2);
int ax9TestBalanceFileEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2);

/* 937 to 937 */
int ax9Read937Write937_3(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9Conversions *conversions);
int ax9Read937Write937MergeCLEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9Conversions *conversions);
int ax9Read937Write937MergeBUEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9Conversions *conversions);
int ax9Read937Write937LimitBU(const char *fileName, X9Parameters *param, X9Conversions *conversions);
int ax9Read937EndorseEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9EndorseParameters *endorse, X9Conversions *conversions);
int ax9TemplateEx(const char *fileName, const char *logFileName, X9Parameters *param, X9Parameters2 *param2, X9Conversions *conversions);

/* Other formats */
int ax9Read937WriteCsvEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2);
int ax9ReadCsvWrite937Ex(const char *fileName, X9Parameters *param, X9Parameters2 *param2, X9Conversions *conversions);
int ax9Read937WriteNsfBlob(const char *fileName, X9Parameters *param);
int ax9Read937WriteNsfSit(const char *fileName, X9Parameters *param);
int ax9Read937WriteNsfMit(const char *fileName, X9Parameters *param);
int ax9ReadNsfSitWrite937(const char *inputFileName, X9Parameters *param, X9Conversions *conversions);
int ax9Verify937WriteNsfBlob(const char *fileName, int mode, int processes, X9Parameters *param);
int ax9Read937Write180(const char *fileName, X9Parameters *param);
int ax9Read937WriteSOP(const char *fileName, X9Parameters *param);
int ax9Read937WriteMal(const char *fileName, X9Parameters *param);
int ax9ReadMalWrite937(const char *fileName, X9Parameters *param);

/* Item lists */
int ax9CopyList(const char *fileName, X9Parameters *param);
int ax9DeleteList(const char *fileName, X9Parameters *param);
int ax9CopyItem(const char *fileName, X9Parameters *param);
int ax9DeleteItem(const char *fileName, X9Parameters *param);
int ax9SelectList937(const char *fileName, X9Parameters *param);
int ax9SelectItem937(const char *fileName, X9Parameters *param);
int ax9SelectListCsv(const char *fileName, X9Parameters *param);
int ax9SelectItemCsv(const char *fileName, X9Parameters *param);
int ax9Append937(const char *fileName, X9Parameters *param);
int ax9Prepend937(const char *fileName, X9Parameters *param);
int ax9AppendCsv(const char *fileName, X9Parameters *param);
int ax9PrependCsv(const char *fileName, X9Parameters *param);
int ax9FindPick(const char *fileName, X9Parameters *param);

/* Fields */
int ax9GetField(const char *fileName, X9Parameters *param);
int ax9SetField(const char *fileName, X9Parameters *param);
int ax9SetAll(const char *fileName, X9Parameters *param);
int ax9LoadTOC(const char *fileName, X9Parameters *param, int *tocCount, uintptr_t *hTocData);
int ax9GetFieldTOC(const char *fileName, X9Parameters *param, int tocCount, uintptr_t hTocData);
int ax9UnLoadTOC(uintptr_t hTocData);

/* Split, merge */
int ax9SplitBundle(const char *fileName, X9Parameters *param);
int ax9SplitCashLetter(const char *fileName, X9Parameters *param);
int ax9Merge(const char *fileName, X9Parameters *param);
int ax9MergeFiles(const char *fileName, X9Parameters *param);

/* Sorts, duplicates */
int ax9Sort(const char *fileName, X9Parameters *param);
int ax9SortPayor(const char *fileName, X9Parameters *param);
int ax9SortBofd(const char *fileName, X9Parameters *param);
int ax9SortBofdAccount(const char *fileName, X9Parameters *param);
int ax9GroupAccount(const char *fileName, X9Parameters *param);
int ax9SortMicr(const char *fileName, X9Parameters *param, X9MicrSortOrder *sort);
int ax9SortItems(const char *fileName, X9Parameters *param);
int ax9CutterSortEx(const char *fileName, X9Parameters *param, X9Parameters2 *param2);
int ax9SortDups(const char *fileName, X9Parameters *param, int *duplicateCount, int startItem, X9ParametersExtra *extra);
int ax9SortDupsWithoutAmount(const char *fileName, X9Parameters *param, int *duplicateCount, int startItem, X9ParametersExtra *extra);
int ax9DupFileTest(const char *fileName, const char *histName, X9Parameters *param);
int ax9DupFileTestAdd(const char *fileName, const char *histName, X9Parameters *param);

/* Returns */
int ax9Return(const char *fileName, X9Parameters *param, X9Conversions *conversions);
int ax9ReturnList(const char *fileName, X9Parameters *param, X9Conversions *conversions);
int ax9ReturnItem(const char *fileName, X9Parameters *param, X9Conversions *conversions);
int ax9ReturnFindList(const char *fileName, X9Parameters *param, X9Conversions *conversions);
int ax9ReturnToForward(const char *fileName, X9Parameters *param, X9Conversions *conversions);
int ax9ReturnToForwardList(const char *fileName, X9Parameters *param, X9Conversions *conversions);
int ax9ReturnToForwardItem(const char *fileName, X9Parameters *param, X9Conversions *conversions);
int ax9ReturnToForwardFindList(const char *fileName, X9Parameters *param, X9Conversions *conversions);

/* MICR and account parsing */
int ax9MicrParse(const char *source, const char *char_translator, char *auxOnus, char *epc, char *route, char *onus, char *amount);
int ax9AccountParse(X9Parameters *param, char *onusField, int nSizeOnus, char *auxOnusField, int nSizeAux, char *accountField,
    int nSizeAccount, char *notAccountField, int nSizeNotAccount, int *accountType, int nSizeAccountType);

#endif
