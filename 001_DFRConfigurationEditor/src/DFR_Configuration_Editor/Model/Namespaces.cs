// Namespaces that the files name in using lines but that hold no types of their own.
namespace DFR_Configuration_Editor.Validation
{
}

namespace DFR_Configuration_Editor.Model.Extensions
{
}
