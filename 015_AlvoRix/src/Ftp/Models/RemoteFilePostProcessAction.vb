Namespace Ftp.Models
''' <summary>
''' These options will be performed after a file is downloaded
''' </summary>
Public Enum RemoteFilePostProcessAction
    '''<summary> Delete the file </summary>
    Delete
    '''<summary> Move the file to another remote directory </summary>
    Move
End Enum
End Namespace
