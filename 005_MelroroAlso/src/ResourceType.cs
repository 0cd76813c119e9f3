/*
 * Names the resource types that syncs are chosen by; ImportInvoices has the fixed value 223.
 */
namespace Melroro.Also {
    public enum ResourceType {
        ImportInvoices = 223
    }
}
