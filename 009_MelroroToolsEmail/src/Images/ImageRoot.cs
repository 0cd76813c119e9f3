/*
 * Empty type whose namespace prefixes the embedded image resource names.
 */
namespace Melroro.Tools.Email.Images
{
    public class ImageRoot
    {
    }
}
