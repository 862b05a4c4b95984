''' <summary>
''' 图片格式，由 Form1.GetImageFileForm 按文件头判断
''' </summary>
Public Enum ImageForm
    BMP
    JPEG
    GIF89
    GIF87
    PNG
    TIFF
    ICO
    CUR
    ANI
    TGA_Normal
    TGA_RLE
    PCX
End Enum
