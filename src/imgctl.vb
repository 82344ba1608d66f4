Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Module imgctl

    'версия библиотеки
    Public Const IMGCTL_VERSION As Short = 124
    ''' <summary>
    ''' IMGCTL_VERSION is the version string without the dot ("1.24" is 124). It can be compared
    ''' with the value ImgctlVersion returns.
    ''' </summary>
    Public Const IMGCTL_BETA As Short = 0
    Public Const IMGCTL_VERSION_STRING As String = "1.24"

    'типы метафайлов
    'image file
    Public Const IMG_ERROR As Integer = &HFFFFFF 'ошибка
    Public Const IMG_UNKNOWN As Integer = 0 'неизвестный
    Public Const IMG_BMP As Integer = 1 'Bitmap file (*.BMP)
    Public Const IMG_BITMAP As Integer = 1
    Public Const IMG_DIB As Integer = 1
    Public Const IMG_RLE As Integer = 1 'RLE file
    Public Const IMG_JPEG As Integer = 2
    Public Const IMG_JPE As Integer = 2
    Public Const IMG_JPG As Integer = 2
    Public Const IMG_EXIF As Integer = 2
    Public Const IMG_PNG As Integer = 3
    Public Const IMG_GIF As Integer = 4
    Public Const IMG_TIFF As Integer = 5
    Public Const IMG_TIF As Integer = 5
    Public Const IMG_PIC As Integer = 6
    Public Const IMG_MAG As Integer = 7
    Public Const IMG_MAKI As Integer = 7
    Public Const IMG_PCX As Integer = 8

    'размер буфера
    Public Const BUFSIZE_ENOUGH As Integer = (-1) 'в буфере целые даные
    'битовые маски
    Public Const RGB555_R As Integer = &H7C00 '// mask of R5G5B5
    Public Const RGB555_G As Integer = &H3E0
    Public Const RGB555_B As Integer = &H1F
    Public Const RGB565_R As Integer = &HF800 'маска цвета R5G6B5
    Public Const RGB565_G As Integer = &H7E0
    Public Const RGB565_B As Integer = &H1F
    Public Const RGB888_R As Integer = &HFF0000
    Public Const RGB888_G As Integer = &HFF00
    Public Const RGB888_B As Integer = &HFF

    'режим для ImgctlToBit
    'биты базового алгоритма
    Public Const TOBIT_DEFAULT As Integer = 0 'значение по умолчанию (диффузия)
    Public Const TOBIT_ORG As Integer = &H100000 'перевести к оригинальному изображению
    Public Const TOBIT_DIFF As Integer = 1 'диффузия или динамика цвета метод пороговых значений
    Public Const TOBIT_DIFFFS As Integer = 2 'диффузия Флойда-Штейнберга
    Public Const TOBIT_DIFFJJN As Integer = 3 'диффузия JJN
    'биты растровой позиции
    Public Const TOBIT_DIFFX As Integer = &H101 'диффузия или динамика цвета метод пороговых значений
    Public Const TOBIT_DIFFXFS As Integer = &H102 'диффузия Флойда-Штейнберга
    Public Const TOBIT_DIFFXJJN As Integer = &H103 'JJN диффузируют
    'биты растрового рассеяния
    Public Const TOBIT_DIFFDX As Integer = &H201 'диффузия или динамика цвета метод пороговых значений
    Public Const TOBIT_DIFFDXFS As Integer = &H202 'диффузия Флойда-Штейнберга
    Public Const TOBIT_DIFFDXJJN As Integer = &H203 'JJN диффузируют

    'режим для ImgctlToBit8
    'биты основного цветового разделения
    Public Const TO8_DIV_RGB As Integer = 0 'независимый RGB (по умолчанию)
    Public Const TO8_DIV_LIGHT As Integer = 1 'яркость
    'биты, выбирающие цвет
    Public Const TO8_SEL_CENTER As Integer = &H0 '(окно 3х3 пиксели, по умолчанию)
    Public Const TO8_SEL_AVGRGB As Integer = &H100 'среднее по цвету (окно 3х3 пикселя)
    Public Const TO8_SEL_AVGPIX As Integer = &H200 'среднее по пикселям (окно 3х3 пикселя)
    'биты назначения цвета
    Public Const TO8_PUT_RGB As Integer = &H0 'RGB (по умолчанию)
    Public Const TO8_PUT_LIGHT As Integer = &H10000 'яркость
    Public Const TO8_PUT_YUV As Integer = &H20000 'YUV

    'значения для изменения размера
    Public Const RESZ_SAME As Short = 0
    Public Const RESZ_RATIO As Short = -1

    'цветовые каналы
    Public Const REP_R As Short = 0
    Public Const REP_RED As Short = 0
    Public Const REP_G As Short = 1
    Public Const REP_GREEN As Short = 1
    Public Const REP_B As Short = 2
    Public Const REP_BLUE As Short = 2

    'значения типа TURN_90, TURN_180, TURN_270
    Public Const TURN_90 As Short = 90
    Public Const TURN_180 As Short = 180
    Public Const TURN_270 As Short = 270


    '------- коды ошибок --------------------

    'коды ошибок: менее как 65536

    'нет ошибки
    Public Const ICERR_NONE As Integer = 0

    'ошибки файла: 65537 - 131072 (0x010000 - 0x01ffff)
    Public Const ICERR_FILE_OPEN As Integer = 65537
    ''' <summary>
    ''' Error codes are grouped by their high word, so code \ 65536 gives the group. For example,
    ''' 65540 = &amp;H10004 is group 1 (file), code 4. The groups are: 1 file, 2 parameter, 3
    ''' memory, 4 image, 5 DIB, 6 bitmap, 7 RLE, 8 JPEG, 9 PNG, 10 API, 11 GIF. ICERR_NONE is 0.
    ''' </summary>
    Public Const ICERR_FILE_READ As Integer = 65538
    Public Const ICERR_FILE_WRITE As Integer = 65539
    Public Const ICERR_FILE_TYPE As Integer = 65540
    Public Const ICERR_FILE_NULL As Integer = 65541
    Public Const ICERR_FILE_SEEK As Integer = 65542
    Public Const ICERR_FILE_SIZE As Integer = 65543

    'ошибка параметра: 131073 - 196608 (0x020000 - 0x02ffff)
    Public Const ICERR_PARAM_NULL As Integer = 131073
    Public Const ICERR_PARAM_SIZE As Integer = 131074
    Public Const ICERR_PARAM_TYPE As Integer = 131075
    Public Const ICERR_PARAM_RANGE As Integer = 131076

    'ошибка памяти: 196609 - 262144 (0x030000 - 0x03ffff)
    Public Const ICERR_MEM_ALLOC As Integer = 196609
    Public Const ICERR_MEM_SIZE As Integer = 196610

    'ошибка изображения: 262145 - 327680 (0x040000 - 0x04ffff)
    Public Const ICERR_IMG_COMPRESS As Integer = 262145
    Public Const ICERR_IMG_RLESIZE As Integer = 262146
    Public Const ICERR_IMG_BITCOUNT As Integer = 262147
    Public Const ICERR_IMG_AREA As Integer = 262148
    Public Const ICERR_IMG_RLETOP As Integer = 262149

    'ошибки DIB: 327681 - 393216 (0x050000 - 0x05ffff)
    Public Const ICERR_DIB_RLECOMP As Integer = 327681
    Public Const ICERR_DIB_RLEEXP As Integer = 327682
    Public Const ICERR_DIB_RLEBIT As Integer = 327683
    Public Const ICERR_DIB_NULL As Integer = 327684
    Public Const ICERR_DIB_UPPER16 As Integer = 327685
    Public Const ICERR_DIB_AREAOUT As Integer = 327686

    'ошибки Bitmap: 393217 - 458752 (0x060000 - 0x06ffff)
    Public Const ICERR_BMP_FILEHEAD As Integer = 393217
    Public Const ICERR_BMP_HEADSIZE As Integer = 393218
    Public Const ICERR_BMP_IMGSIZE As Integer = 393219
    Public Const ICERR_BMP_COMPRESS As Integer = 393220

    'ошибки RLE: 458753 - 524288 (0x070000 - 0x07ffff)
    Public Const ICERR_RLE_TOPDOWN As Integer = 458753 '(BITMAPHEADER)
    Public Const ICERR_RLE_DATASIZE As Integer = 458754 'RLE TYPE 8(16184) TYPE 4(9719)

    'ошибки JPEG: 524289 - 589824 (0x080000 - 0x08ffff)
    Public Const ICERR_JPEG_LIBERR As Integer = 524289

    'ошибки PNG: 589825 - 655360
    Public Const ICERR_PNG_LIBERR As Integer = 589825
    Public Const ICERR_PNG_NOALPHA As Integer = 589826

    'ошибки GIF: 720897 -
    Public Const ICERR_GIF_FILEHEAD As Integer = 720897
    ''' <summary>
    ''' The GIF group uses high word &amp;HB (720898 = &amp;HB0002), one past the API group &amp;HA,
    ''' even though it is listed before it.
    ''' </summary>
    Public Const ICERR_GIF_BLOCK As Integer = 720898

    'ошибки API: 655361 - 720896 (0x0a0000 - 0x0affff)
    Public Const ICERR_API_STRETCH As Integer = 655361
    Public Const ICERR_API_SETMODE As Integer = 655362
    Public Const ICERR_API_SECTION As Integer = 655363
    Public Const ICERR_API_COMDC As Integer = 655364
    Public Const ICERR_API_SELOBJ As Integer = 655365
    Public Const ICERR_API_BITBLT As Integer = 655366


    'значения BITMAPINFOHEADER.biCompression
    'Not compressed формат (32 бита, 24 бита, 8 бит, 4 бита, 1 бит)
    Public Const BI_RGB As Short = 0
    'формат RLE (8 бит)
    Public Const BI_RLE8 As Short = 1
    'формат RLE (4 бита)
    Public Const BI_RLE4 As Short = 2
    'Not compressed формат с битовыми масками
    Public Const BI_BITFIELDS As Short = 3

    ''' <summary>
    ''' These are the standard GDI raster-operation codes for the dwRop parameter. SRCCOPY copies
    ''' the source unchanged.
    ''' </summary>
    Public Const BLACKNESS As Integer = &H42 'коэффициент растрирования
    Public Const DSTINVERT As Integer = &H550009 'коэффициент растрирования
    Public Const MERGECOPY As Integer = &HC000CA 'коэффициент растрирования
    Public Const MERGEPAINT As Integer = &HBB0226 'коэффициент растрирования
    Public Const NOTSRCCOPY As Integer = &H330008 'коэффициент растрирования
    Public Const NOTSRCERASE As Integer = &H1100A6 'коэффициент растрирования
    Public Const PATCOPY As Integer = &HF00021 'коэффициент растрирования
    Public Const PATINVERT As Integer = &H5A0049 'коэффициент растрирования
    Public Const PATPAINT As Integer = &HFB0A09 'коэффициент растрирования
    Public Const SRCAND As Integer = &H8800C6 'коэффициент растрирования
    Public Const SRCCOPY As Integer = &HCC0020 'коэффициент растрирования
    Public Const SRCERASE As Integer = &H440328 'коэффициент растрирования
    Public Const SRCINVERT As Integer = &H660046 'коэффициент растрирования
    Public Const SRCPAINT As Integer = &HEE0086 'коэффициент растрирования
    Public Const WHITENESS As Integer = &HFF0062 'коэффициент растрирования

    'для StretchBlt
    Public Const BLACKONWHITE As Short = 1
    ''' <summary>
    ''' These are the GDI stretch modes, passed as iStretchMode to DIBtoDCex2.
    ''' </summary>
    Public Const WHITEONBLACK As Short = 2
    Public Const COLORONCOLOR As Short = 3
    Public Const HALFTONE As Short = 4

    Public Declare Function ImgctlVersion Lib "imgctl" () As Short
    Public Declare Function ImgctlBeta Lib "imgctl" () As Short
    Public Declare Function ImgctlError Lib "imgctl" () As Integer
    Public Declare Sub ImgctlErrorClear Lib "imgctl" ()

    'формат файла смешанного типа и атрибут
    'Формат файлов смешанного типа
    Public Declare Function GetImageMType Lib "imgctl" (ByRef pBuffer As Byte, ByVal dwBufSize As Integer, ByRef pdwFlag As Integer) As Integer

    'преобразовать рисунок в DIB
    Public Declare Function ToDIB Lib "imgctl" (ByVal lpImageFile As String) As Integer
    ''' <summary>
    ''' pBuffer is passed ByRef as one Byte. Pass the first element of the byte array, with
    ''' dwBufSize as its length. CreateDIB's pvData is passed the same way.
    ''' </summary>
    Public Declare Function MtoDIB Lib "imgctl" (ByRef pBuffer As Byte, ByVal dwBufSize As Integer) As Integer

    ''' <summary>
    ''' VBFixedArray(255) means 256 entries (0 to 255), one per channel level. The arrays stay
    ''' Nothing until Initialize is called, because a structure cannot run a parameterless
    ''' constructor.
    ''' </summary>
    Public Structure CONVTABLE
        <VBFixedArray(255)> Public tblB() As Byte
        <VBFixedArray(255)> Public tblG() As Byte
        <VBFixedArray(255)> Public tblR() As Byte

        Public Sub Initialize()
            ReDim tblB(255)
            ReDim tblG(255)
            ReDim tblR(255)
        End Sub
    End Structure

    'Получить структуру DIB
    Public Declare Function DeleteDIB Lib "imgctl" (ByVal hDIB As Integer) As Integer
    Public Declare Function HeadDIB Lib "imgctl" (ByVal hDIB As Integer, <MarshalAs(UnmanagedType.Struct)> ByRef pbmih As BITMAPINFOHEADER) As Integer

    'Читать точку DIB
    Public Declare Function PixelDIB Lib "imgctl" (ByVal hDIB As Integer, ByVal lXPos As Integer, ByVal lYPos As Integer) As Integer


    Public Structure PALTRANS
        <VBFixedArray(255)> Public trans() As Byte
        Public dwNum As Integer

        Public Sub Initialize()
            ReDim trans(255)
        End Sub
    End Structure

    'Bitmap loading process parameters

    Public Structure BITMAPINFOHEADER
        ''' <summary>
        ''' Field order and sizes must match the native header. Three Integers, two Shorts and six
        ''' Integers make 40 bytes, the value biSize normally holds.
        ''' </summary>
        Public biSize As Integer
        Public biWidth As Integer
        Public biHeight As Integer
        Public biPlanes As Short
        Public biBitCount As Short
        Public biCompression As Integer
        Public biSizeImage As Integer
        Public biXPelsPerMeter As Integer
        Public biYPelsPerMeter As Integer
        Public biClrUsed As Integer
        Public biClrImportant As Integer
    End Structure

    Public Structure RGBQUAD
        ''' <summary>
        ''' The field order is blue, green, red, reserved, matching the GDI colour-table layout.
        ''' </summary>
        Public rgbBlue As Byte
        Public rgbGreen As Byte
        Public rgbRed As Byte
        Public rgbReserved As Byte
    End Structure

    ''' <summary>
    ''' The header is followed by a 256-entry colour table. Initialize must run before the structure
    ''' is filled.
    ''' </summary>
    Public Structure BITMAPINFO
        Public bmiHeader As BITMAPINFOHEADER
        <VBFixedArray(255), MarshalAs(UnmanagedType.ByValArray, SizeConst:=256)> Public bmiColors() As RGBQUAD

        Public Sub Initialize()
            ReDim bmiColors(255)
        End Sub
    End Structure


    'создать Dib
    Public Declare Function CreateDIB Lib "imgctl" (ByRef pbmi As BITMAPINFO, ByRef pvData As Byte) As Integer


    'GIF

    'Playback options
    Public Structure GIFANIOPT
        Public dwFlag As Integer
        Public clrBack As Integer
        Public wLogWidth As Short
        Public wLogHeight As Short
        Public wLoopCount As Short
        Public wReserved As Short
    End Structure

    'Scene option
    Public Structure GIFANISCENE
        Public dwFlag As Integer
        Public clrTrans As Integer
        Public wLogLeft As Short
        Public wLogTop As Short
        Public dwLzwCount As Integer
        Public dwBitCount As Integer
        Public wDisposal As Short
        Public wTime As Short
        Public hDIB As Integer
    End Structure

    ''' <summary>
    ''' Each flag marks which structure field holds a meaningful value, and flags combine with Or.
    ''' For example, GOF_LOGICAL Or GOF_TRNSCOLOR = &amp;H9. The GOF, GAF and GSF sets use the same
    ''' bit for the same field.
    ''' </summary>
    Public Const GOF_LOGICAL As Integer = &H1 'wLogWidth,wLogHeight флаг
    Public Const GOF_TRNSCOLOR As Integer = &H8 'clrTrans флаг
    Public Const GOF_BACKCOLOR As Integer = &H10 'clrBack флаг
    Public Const GOF_INTERLACING As Integer = &H80
    Public Const GOF_BACKPALETTE As Integer = &H10000
    Public Const GOF_TRNSPALETTE As Integer = &H20000
    Public Const GOF_LZWCLRCOUNT As Integer = &H80000 'dwBitCount флаг
    Public Const GOF_LZWNOTUSE As Integer = &H100000 'dwLzwCount флаг
    Public Const GOF_BITCOUNT As Integer = &H200000 'dwBitCount флаг


    Public Const GAF_LOGICAL As Integer = &H1 'wLogWidth,wLogHeight флаг
    Public Const GAF_BACKCOLOR As Integer = &H10 'clrBack флаг
    Public Const GAF_LOOPCOUNT As Integer = &H400 'wLoopCount флаг
    Public Const GAF_NOTANI As Integer = &H800

    Public Const GSF_LOGICAL As Integer = &H1 'wLogWidth,wLogHeight флаг
    Public Const GSF_TRNSCOLOR As Integer = &H8 'clrTrans флаг
    Public Const GSF_INTERLACING As Integer = &H80 'флаг (только чтение)
    Public Const GSF_TRNSPALETTE As Integer = &H20000 'флаг (только чтение)
    Public Const GSF_LZWCLRCOUNT As Integer = &H80000 'dwBitCount флаг (только чтение)
    Public Const GSF_LZWNOTUSE As Integer = &H100000 'dwLzwCount флаг (только чтение)
    Public Const GSF_BITCOUNT As Integer = &H200000 'dwBitCount флаг
    Public Const GSF_DISPOSAL As Integer = &H1000 'wDisposal флаг
    Public Const GSF_USERINPUT As Integer = &H2000 'wTime флаг

    'wDisposal константы
    Public Const GS_DISP_NONE As Short = 0
    Public Const GS_DISP_LEAVE As Short = 1
    Public Const GS_DISP_BACK As Short = 2
    Public Const GS_DISP_PREV As Short = 3


    ''' <summary>
    ''' The four Shorts sit together after three Integers, so no padding is added: 20 + 8 = 28
    ''' bytes.
    ''' </summary>
    Public Structure GIFOPT  '4 байта x 5 + 2 байт x 4
        Public dwFlag As Integer
        Public clrTrans As Integer
        Public clrBack As Integer
        Public wLogWidth As Short
        Public wLogHeight As Short
        Public wLogLeft As Short
        Public wLogTop As Short
        Public dwLzwCount As Integer
        Public dwBitCount As Integer
    End Structure

    'преобразовать Dib в Bmp
    Public Declare Function DIBtoBMP Lib "imgctl" (ByVal lpBmpFile As String, ByVal hDIB As Integer) As Integer

    'преобразовать Dib в Jpeg
    Public Declare Function DIBtoJPG Lib "imgctl" (ByVal lpJpegFile As String, ByVal hDIB As Integer, ByVal iQuality As Integer, ByVal bProgression As Integer) As Integer

    'преобразовать Dib в Png
    Public Declare Function DIBtoPNG Lib "imgctl" (ByVal lpPngFile As String, ByVal hDIB As Integer, ByVal bInterlacing As Integer) As Integer

    'Dib ---> Gif
    Public Declare Function DIBtoGIF Lib "imgctl" (ByVal lpGifFile As String, ByVal hDIB As Integer, ByVal bInterlacing As Integer) As Integer

    'Преобразовать Dib в Dc
    Public Declare Function DIBtoDC Lib "imgctl" (ByVal hdc As Integer, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hDIB As Integer, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Integer

    'Dib ---> Dc (Improved Version)
    Public Declare Function DIBtoDCex Lib "imgctl" (ByVal hdc As Integer, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nDestWidth As Integer, ByVal nDestHeight As Integer, ByVal hDIB As Integer, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal nSrcWidth As Integer, ByVal nSrcHeight As Integer, ByVal dwRop As Integer) As Integer

    'Dib→Dcへの転送（拡張版、伸縮モード指定）
    Public Declare Function DIBtoDCex2 Lib "imgctl" (ByVal hdc As Integer, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nDestWidth As Integer, ByVal nDestHeight As Integer, ByVal hDIB As Integer, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal nSrcWidth As Integer, ByVal nSrcHeight As Integer, ByVal dwRop As Integer, ByVal iStretchMode As Integer) As Integer

    'Dib выравнивание толщины
    Public Declare Function GrayDIB Lib "imgctl" (ByVal hDIB As Integer, ByVal wStrength As Short) As Integer
    'Dib ЗАМЕНА
    Public Structure REPAINTINFO
        ''' <summary>
        ''' Each entry maps colBefore to colAfter, and dwRepaintNum gives the number of entries.
        ''' </summary>
        Public colBefore As Integer
        Public colAfter As Integer
    End Structure

    Public Declare Function RepaintDIB Lib "imgctl" (ByVal hDIB As Integer, <MarshalAs(UnmanagedType.Struct)> ByRef repis As REPAINTINFO, ByVal dwRepaintNum As Integer) As Integer

    'контраст Dib
    Public Declare Function ContrastDIB Lib "imgctl" (ByVal hDIB As Integer, ByVal rStr As Short, ByVal gStr As Short, ByVal bStr As Short) As Integer


    'com не использует
    Public Declare Function CutDIB Lib "imgctl" (ByVal hDIB As Integer, ByVal lX As Integer, ByVal lY As Integer, ByVal lWidth As Integer, ByVal lHeight As Integer) As Integer

    'поверните dib
    Public Declare Function TurnDIB Lib "imgctl" (ByVal hDIB As Integer, ByVal iTurnType As Integer) As Integer
    'dib размер изменить
    Public Declare Function ResizeDIB Lib "imgctl" (ByVal hDIB As Integer, ByVal lWidth As Integer, ByVal lHeight As Integer) As Integer

    'фильтры PNG
    Public Const PO_FILTER_NONE As Integer = &H8
    ''' <summary>
    ''' The filter bits are distinct and can be combined. All five together give &amp;HF8.
    ''' </summary>
    Public Const PO_FILTER_SUB As Integer = &H10
    Public Const PO_FILTER_UP As Integer = &H20
    Public Const PO_FILTER_AVG As Integer = &H40
    Public Const PO_FILTER_PAETH As Integer = &H80
    Public Const PO_FILTER_ALL As Integer = PO_FILTER_NONE Or PO_FILTER_SUB Or PO_FILTER_UP Or PO_FILTER_AVG Or PO_FILTER_PAETH

    'PNG GAMA (1/2.2) * 100000 = 45455
    Public Const PO_GAMMA_NORMAL As Integer = 45455
    'PNG GAMA (Windows) (1/2.2) * 100000 = 45455
    Public Const PO_GAMMA_WIN As Integer = 45455
    'PNG GAMA (Mac) (1/1.8) * 100000 = 55556
    Public Const PO_GAMMA_MAC As Integer = 55556

    Public Declare Function TurnDIBex Lib "imgctl" (ByVal hDIB As Integer, ByVal lAngle As Integer, ByVal clrBack As Integer) As Integer
    'PNG
    Public Structure PNGOPT
        ''' <summary>
        ''' wCompLevel and wReserved share one 4-byte slot, which keeps the following Integers
        ''' aligned. The total is 4 + 4 + 7 * 4 = 36 bytes.
        ''' </summary>
        Public dwFlag As Integer
        Public wCompLevel As Short
        Public wReserved As Short
        Public dwFilter As Integer
        Public dwGamma As Integer
        Public clrTrans As Integer
        Public clrBack As Integer
        Public lpText As Integer
        Public dwReserved1 As Integer
        Public dwReserved2 As Integer
    End Structure

    ''' <summary>
    ''' These bits mark which PNGOPT fields apply. The transparent colour, background colour,
    ''' interlacing and palette bits have the same values as the GIF flags.
    ''' </summary>
    Public Const POF_COMPLEVEL As Integer = &H1
    Public Const POF_FILTER As Integer = &H2
    Public Const POF_GAMMA As Integer = &H4
    Public Const POF_TRNSCOLOR As Integer = &H8
    Public Const POF_BACKCOLOR As Integer = &H10
    Public Const POF_TEXT As Integer = &H20
    Public Const POF_TEXTCOMP As Integer = &H40
    Public Const POF_INTERLACING As Integer = &H80
    Public Const POF_TIME As Integer = &H100
    Public Const POF_BACKPALETTE As Integer = &H10000
    Public Const POF_TRNSPALETTE As Integer = &H20000
    Public Const POF_TRNSALPHA As Integer = &H40000

    'Не используется COM
    Public Structure PASTEINFO
        Public colDest As Integer
        Public colSrc As Integer
        Public dwReserved As Integer
        Public lParam As Integer
        ''' <summary>
        ''' The RECT is stored inline as 16 bytes, between lParam and lXDest.
        ''' </summary>
        Public rcArea As RECT
        Public lXDest As Integer
        Public lYDest As Integer
        Public lXSrc As Integer
        Public lYSrc As Integer
    End Structure


    Public Structure RECT
        ''' <summary>
        ''' Only the field order and sizes reach native code: left, top, right, bottom.
        ''' </summary>
        Public left_Renamed As Integer
        Public top As Integer
        Public right_Renamed As Integer
        Public bottom As Integer
    End Structure

End Module
