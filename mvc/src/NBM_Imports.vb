' Declares the managed entry points into a native library (named by DLLname) through P/Invoke, and
' the enums that mirror the library's numeric codes. Every import uses the Cdecl calling
' convention, Unicode strings and exact entry-point names, so text crosses as UTF-16 and callers
' see the same numbers the native side returns. Most calls report a cm_result. Text comes back by
' filling a caller-supplied StringBuilder whose capacity goes along as a size argument, while a
' few calls return a value or flag directly. Parameters are addressed by UInteger number and
' registers mostly by Byte address, and change events arrive through a cm_notify_function_t
' delegate registered with cm_registerNotification.
Option Explicit On
Option Strict On
Imports System.Runtime.InteropServices

''' <summary>
''' Module members are shared, so callers invoke these declarations without an instance, and Friend
''' keeps them inside this assembly.
''' </summary>
Module nbm_import
    ''' <summary>
    ''' Every import below names this file. The runtime resolves it through the normal Windows DLL
    ''' search on the first call, so a missing file raises DllNotFoundException at that call rather
    ''' than at startup. A missing export raises EntryPointNotFoundException, and ExactSpelling
    ''' stops the runtime from trying A- or W-suffixed names.
    ''' </summary>
    Friend Const DLLname = "cm_nbmx100.dll"

    'nbm_base.h
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getParameter", ExactSpelling:=True)> _
    Friend Function cm_getParameter_hidden(ByVal param As UInteger, _
                                       ByVal str As System.Text.StringBuilder, ByVal size As Integer) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' As with cm_getParameter above, the caller allocates a StringBuilder, for example New
    ''' StringBuilder(256), and passes its capacity as size. With CharSet.Unicode the marshaller
    ''' hands native code a wide-character buffer of that capacity and copies the text back on
    ''' return, so size must not exceed the capacity.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getCaption", ExactSpelling:=True)> _
    Friend Function cm_getCaption_hidden(ByVal param As UInteger, _
                                     ByVal str As System.Text.StringBuilder, ByVal size As Integer) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' The group crosses as a plain 4-byte integer because cm_group is declared As Int32.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getGroup", ExactSpelling:=True)> _
    Friend Function cm_getGroup_hidden(ByVal grp As nbm_types.cm_group, _
                                         ByVal str As System.Text.StringBuilder, ByVal size As Integer) As nbm_types.cm_result
    End Function

    ''' <summary>
    ''' Follows the same buffer rule as cm_getGroup, and the category crosses as its Int32 value.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getCategory", ExactSpelling:=True)> _
    Friend Function cm_getCategory_hidden(ByVal cat As nbm_types.cm_category, _
                                             ByVal str As System.Text.StringBuilder, ByVal size As Integer) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' col and row are ByRef, so native code receives pointers and writes the position into the
    ''' caller's variables. They keep their previous values if it writes nothing.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getGroupLocation", ExactSpelling:=True)> _
    Friend Function cm_getGroupLocation_hidden(ByVal cat As nbm_types.cm_category, _
                                             ByVal grp As nbm_types.cm_group, _
                                             ByRef col As UInteger, _
                                             ByRef row As UInteger) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' Description text follows the same StringBuilder and size rule.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getDescription", ExactSpelling:=True)> _
    Friend Function cm_getDescription_hidden(ByVal param As UInteger, _
                                                 ByVal str As System.Text.StringBuilder, ByVal size As Integer) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' Check the cm_result before reading the builder, since the builder holds only what native
    ''' code wrote.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getParamDetails", ExactSpelling:=True)> _
    Friend Function cm_getParamDetails_hidden(ByVal param As UInteger, _
                                                     ByVal str As System.Text.StringBuilder, ByVal size As Integer) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' grp is written through a pointer, and any Int32 that native code writes lands in the enum,
    ''' even one with no named member.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getParamGroup", ExactSpelling:=True)> _
    Friend Function cm_getParamGroup_hidden(ByVal param As UInteger, _
                                             ByRef grp As nbm_types.cm_group) As nbm_types.cm_result
    End Function
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getParamCategory", ExactSpelling:=True)> _
    Friend Function cm_getParamCategory_hidden(ByVal param As UInteger, _
                                             ByRef cat As nbm_types.cm_category) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' position is a 2-byte UInt16 out value, so widen it before any arithmetic that could pass
    ''' 65535.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getParamGroupPosition", ExactSpelling:=True)> _
    Friend Function cm_getParamGroupPosition_hidden(ByVal param As UInteger, _
                                             ByRef position As UInt16) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' count is likewise a 2-byte out value for the given category and group pair.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getGroupParamCount", ExactSpelling:=True)> _
    Friend Function cm_getGroupParamCount_hidden(ByVal cat As nbm_types.cm_category, _
                                             ByVal grp As nbm_types.cm_group, _
                                             ByRef count As UInt16) As nbm_types.cm_result
    End Function

    ''' <summary>
    ''' Returns the count directly instead of a cm_result, so this call gives no error code.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getValueCount", ExactSpelling:=True)> _
    Friend Function cm_getValueCount_hidden(ByVal param As UInteger) As UInteger
    End Function

    'nbm_data.h
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_modelIsUpdated", ExactSpelling:=True)> _
    Friend Function cm_ModelIsUpdated_hidden() As Integer
    End Function
    ''' <summary>
    ''' Boolean returns use default marshalling, which reads a 4-byte Win32 BOOL, so any nonzero
    ''' value becomes True.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getUpdateState", ExactSpelling:=True)> _
    Friend Function cm_getUpdateState_hidden(ByVal param As UInteger) As Boolean
    End Function
    ''' <summary>
    ''' index selects which of the parameter's value texts is written, and sz is the builder
    ''' capacity as with size above.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getParamValueText", ExactSpelling:=True)> _
    Friend Function cm_getParamValueText_hidden(ByVal param As UInteger, ByVal index As UInteger, _
                                                ByVal str As System.Text.StringBuilder, ByVal sz As Integer) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' value is written through a pointer, so treat it as unset unless the result is Ok.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getParamCurValue", ExactSpelling:=True)> _
    Friend Function cm_getParamCurValue_hidden(ByVal param As UInteger, ByRef value As UInteger) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' This is the declaration that reaches native code, and the Double overload below funnels into
    ''' it.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getParamValueAsInt", ExactSpelling:=True)> _
    Friend Function cm_getParamValueAsInt_hidden(ByVal param As UInteger, ByVal index As Integer, ByRef value As UInteger) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' Reads through the UInteger overload above, since the native export writes a 4-byte integer,
    ''' and hands the value on as a Double. VB picks the overload from the type of the variable
    ''' passed as value.
    ''' </summary>
    Friend Function cm_getParamValueAsInt_hidden(ByVal param As UInteger, ByVal index As Integer, ByRef value As Double) As nbm_types.cm_result
        ' v starts at 0, so if native code leaves it unwritten, value also ends up 0.
        Dim v As UInteger
        ' Because v is UInteger, overload resolution picks the imported declaration and not this
        ' function, so the call does not recurse. Assigning to the function name sets the returned
        ' cm_result.
        cm_getParamValueAsInt_hidden = cm_getParamValueAsInt_hidden(param, index, v)
        ' UInteger to Double is a widening conversion, so Option Strict allows it, and it is exact
        ' for every UInteger (4294967295 stays 4294967295.0). value is set whatever the result
        ' was.
        value = v
    End Function
    ''' <summary>
    ''' Returns the current value as text under the same buffer rule, and cm_setParamCurValueAsText
    ''' is the text form for writing it.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getParamCurValueAsText", ExactSpelling:=True)> _
    Friend Function cm_getParamCurValueAsText_hidden(ByVal param As UInteger, _
                                                ByVal str As System.Text.StringBuilder, ByVal sz As Integer) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' Returns the default directly, with no cm_result.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getDefaultValue", ExactSpelling:=True)> _
    Friend Function cm_getDefaultValue_hidden(ByVal param As UInteger) As UInteger
    End Function
    ''' <summary>
    ''' The hint arrives as an Int32 that maps onto cm_displayHint, where dh_trackbar at 16 is the
    ''' last named value.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getDisplayHint", ExactSpelling:=True)> _
    Friend Function cm_getDisplayHint_hidden(ByVal param As UInteger) As nbm_types.cm_displayHint
    End Function
    ''' <summary>
    ''' The delegate becomes a Cdecl function pointer, but the marshaller does not keep it alive.
    ''' The caller must hold a reference, for example in a field, for as long as it is registered,
    ''' or the garbage collector may free it while native code still calls it.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_registerNotification", ExactSpelling:=True)> _
    Friend Sub cm_registerNotification_hidden(ByVal callback As nbm_types.cm_notify_function_t)
    End Sub
    ''' <summary>
    ''' Pass the same delegate instance that was registered, and drop the held reference only after
    ''' this call returns.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_unregisterNotification", ExactSpelling:=True)> _
    Friend Sub cm_unregisterNotification_hidden(ByVal callback As nbm_types.cm_notify_function_t)
    End Sub

    ''' <summary>
    ''' Takes a parameter number, while cm_readRegister takes a byte address instead.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_readParameter", ExactSpelling:=True)> _
    Friend Function cm_readParameter_hidden(ByVal param As UInteger) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' address is a single Byte, so only 0 to 255 can be passed, and native code reports an
    ''' out-of-range address as cm_badAddress.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_readRegister", ExactSpelling:=True)> _
    Friend Function cm_readRegister_hidden(ByVal address As Byte) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' Takes no arguments and reports only a cm_result, as does cm_readReadOnly below.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_readAll", ExactSpelling:=True)> _
    Friend Function cm_readAll_hidden() As nbm_types.cm_result
    End Function
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_readReadOnly", ExactSpelling:=True)> _
    Friend Function cm_readReadOnly_hidden() As nbm_types.cm_result
    End Function

    ''' <summary>
    ''' Takes the raw UInteger value, and cm_setParamCurValueAsText is the text form.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_setParamCurValue", ExactSpelling:=True)> _
    Friend Function cm_setParamCurValue_hidden(ByVal Parameter As UInteger, ByVal value As UInteger) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' str crosses as a read-only, null-terminated UTF-16 pointer, so native code gets no buffer to
    ''' write back into.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_setParamCurValueAsText", ExactSpelling:=True)> _
    Friend Function cm_setParamCurValueAsText_hidden(ByVal Parameter As UInteger, ByVal str As String) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' value is UInteger here while cm_setAndWriteRegister takes a Byte, so moving a value to that
    ''' call needs CByte, which throws OverflowException above 255.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_setRegister", ExactSpelling:=True)> _
    Friend Function cm_setRegister_hidden(ByVal address As Byte, ByVal value As UInteger) As nbm_types.cm_result
    End Function

    ''' <summary>
    ''' Takes only the parameter number and returns a cm_result.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_writeParameter", ExactSpelling:=True)> _
    Friend Function cm_writeParameter_hidden(ByVal Parameter As UInteger) As nbm_types.cm_result
    End Function
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_writeRegister", ExactSpelling:=True)> _
    Friend Function cm_writeRegister_hidden(ByVal address As Byte) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' cm_writeAll and cm_writeAllChanges take no arguments and report only a cm_result.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_writeAll", ExactSpelling:=True)> _
    Friend Function cm_writeAll_hidden() As nbm_types.cm_result
    End Function
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_writeAllChanges", ExactSpelling:=True)> _
    Friend Function cm_writeAllChanges_hidden() As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' Takes both number and value in a single call.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_setAndWriteParameter", ExactSpelling:=True)> _
    Friend Function cm_setAndWriteParameter_hidden(ByVal Parameter As UInteger, ByVal value As UInteger) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' Both address and value are Byte, so each is limited to 0 to 255.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_setAndWriteRegister", ExactSpelling:=True)> _
    Friend Function cm_setAndWriteRegister_hidden(ByVal address As Byte, ByVal value As Byte) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' log_mask passes through as a 32-bit value, and as a Sub this reports no result.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_init", ExactSpelling:=True)> _
    Friend Sub cm_init_hidden(ByVal log_mask As UInteger)
    End Sub
    ''' <summary>
    ''' Like cm_init, this reports nothing back.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_deInit", ExactSpelling:=True)> _
    Friend Sub cm_deInit_hidden()
    End Sub

    'helpful functions
    '------------------------------------------------------------------------------

    'cm_math functions
    '-----------------------
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getBatteryVoltage", ExactSpelling:=True)> _
    Friend Function cm_getBatteryVoltage_hidden() As Double
    End Function
    ''' <summary>
    ''' Double crosses as an 8-byte IEEE double in both directions, as in the getters and setters
    ''' around it.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_setBatteryVoltage", ExactSpelling:=True)> _
    Friend Sub cm_setBatteryVoltage_hidden(ByVal voltage As Double)
    End Sub
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getInductor", ExactSpelling:=True)> _
    Friend Function cm_getInductor_hidden() As Double
    End Function
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_setInductor", ExactSpelling:=True)> _
    Friend Sub cm_setInductor_hidden(ByVal uH As Double)
    End Sub
    ''' <summary>
    ''' The stored-energy values come back directly as Double, with no result code.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_storedEnergieC", ExactSpelling:=True)> _
    Friend Function cm_storedEnergieC_hidden() As Double
    End Function
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_storedEnergieAh", ExactSpelling:=True)> _
    Friend Function cm_storedEnergieAh_hidden() As Double
    End Function

    ''' <summary>
    ''' file is a read-only UTF-16 path, and the result uses the MIF codes in cm_result.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_writeMIF", ExactSpelling:=True)> _
    Friend Function cm_writeMIF_hidden(ByVal file As String) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' errRef is an out value whose meaning depends on the returned code, as the cm_result comments
    ''' note.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_readMIF", ExactSpelling:=True)> _
    Friend Function cm_readMIF_hidden(ByVal filename As String, ByRef errRef As UInteger) As nbm_types.cm_result
    End Function

    ''' <summary>
    ''' The counts come back as Int32 with no cm_result.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getGroupCount", ExactSpelling:=True)> _
    Friend Function cm_getGroupCount_hidden() As Integer
    End Function
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getCategoryCount", ExactSpelling:=True)> _
    Friend Function cm_getCategoryCount_hidden() As Integer
    End Function
    ''' <summary>
    ''' category is Int32, but under Option Strict a cm_category can still be passed directly,
    ''' because an enum widens to its underlying type.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getCategoryGroupCount", ExactSpelling:=True)> _
    Friend Function cm_getCategoryGroupCount_hidden(ByVal category As Int32) As Integer
    End Function

    ''' <summary>
    ''' Takes two separate buffers, each with its own capacity. Both sizes are UInteger here, so
    ''' pass CUInt(sb.Capacity).
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getHierarchy", ExactSpelling:=True)> _
    Friend Function cm_getHierarchy_hidden(ByVal Parameter As UInteger, ByVal group As System.Text.StringBuilder, ByVal groupsz As UInteger, _
                            ByVal category As System.Text.StringBuilder, ByVal catsz As UInteger) As nbm_types.cm_result
    End Function

    ''' <summary>
    ''' address receives the register byte that holds the given parameter.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getRegister", ExactSpelling:=True)> _
    Friend Function cm_getRegister_hidden(ByVal Parameter As UInteger, ByRef address As Byte) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' count is an Int32 out value written through a pointer.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getRegisterCount", ExactSpelling:=True)> _
    Friend Function cm_getRegisterCount_hidden(ByVal Parameter As UInteger, ByRef count As Integer) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' address is Integer here, and the register byte comes back directly with no result code.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getRegisterValue", ExactSpelling:=True)> _
    Friend Function cm_getRegisterValue_hidden(ByVal address As Integer) As Byte
    End Function

    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_ResetChangedState", ExactSpelling:=True)> _
    Friend Sub cm_ResetChangedState_hidden()
    End Sub

    ''' <summary>
    ''' The Boolean argument marshals as a 4-byte BOOL, with False as 0 and True as 1.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_notificationsEnabled", ExactSpelling:=True)> _
    Friend Sub cm_notificationsEnabled_hidden(ByVal enabled As Boolean)
    End Sub

    ''' <summary>
    ''' These per-parameter flags follow the same BOOL rule as cm_getUpdateState.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getReadable", ExactSpelling:=True)> _
    Friend Function cm_getReadable_hidden(ByVal param As UInteger) As Boolean
    End Function
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getWritable", ExactSpelling:=True)> _
    Friend Function cm_getWritable_hidden(ByVal param As UInteger) As Boolean
    End Function
    ''' <summary>
    ''' These per-register flags are keyed by byte address.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_isRegReadable", ExactSpelling:=True)> _
    Friend Function cm_isRegReadable_hidden(ByVal address As Byte) As Boolean
    End Function
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_isRegWritable", ExactSpelling:=True)> _
    Friend Function cm_isRegWritable_hidden(ByVal address As Byte) As Boolean
    End Function
    ''' <summary>
    ''' size is UInteger, so pass CUInt of the builder's capacity, as with cm_getDeviceInfo and
    ''' cm_getChipName.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getInterfaceInfo", ExactSpelling:=True)> _
    Friend Function cm_getInterfaceInfo_hidden(ByVal text As System.Text.StringBuilder, ByVal size As UInteger) As nbm_types.cm_result
    End Function
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getDeviceInfo", ExactSpelling:=True)> _
    Friend Function cm_getDeviceInfo_hidden(ByVal text As System.Text.StringBuilder, ByVal size As UInteger) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' No size goes with shortcut, so the builder's capacity is all the room native code has.
    ''' modifier comes back as UInteger, and Option Strict needs CType to turn it into a
    ''' cm_modifier.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getShortcut", ExactSpelling:=True)> _
    Friend Function cm_getShortcut_hidden(ByVal param As UInteger, ByVal shortcut As System.Text.StringBuilder, ByRef modifier As UInteger) As nbm_types.cm_result
    End Function
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getChipName", ExactSpelling:=True)> _
    Friend Function cm_getChipName_hidden(ByVal name As System.Text.StringBuilder, ByVal size As UInteger) As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' Returns the chip type directly, where no_chip is -1.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getChipType", ExactSpelling:=True)> _
    Friend Function cm_getChipType_hidden() As nbm_types.cm_chipType
    End Function
    ''' <summary>
    ''' Returns the count directly as UInteger.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getParameterCount", ExactSpelling:=True)> _
    Friend Function cm_getParameterCount_hidden() As UInteger
    End Function
    ''' <summary>
    ''' Only a cm_result comes back, and Ok is its one success value.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_getComReady", ExactSpelling:=True)> _
    Friend Function cm_getComReady_hidden() As nbm_types.cm_result
    End Function
    ''' <summary>
    ''' ct crosses as its Int32 value.
    ''' </summary>
    <DllImportAttribute(DLLname, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="cm_setChipType", ExactSpelling:=True)> _
    Friend Function cm_setChipType_hidden(ByVal ct As nbm_types.cm_chipType) As nbm_types.cm_result
    End Function

End Module

'============================================================================================
'Constants
'============================================================================================
Public Module nbm_types
#Region "Enumerates"
    '< settings (=parameters) groups
    Public Enum cm_category As Int32
        ''' <summary>
        ''' Values are implicit: cat_state 0, cat_control 1, cat_count 2. Adding a member before
        ''' cat_count renumbers it, and the numbers must match the native side.
        ''' </summary>
        cat_state = 0
        cat_control
        cat_count
    End Enum
    '< settings (=parameters) groups
    Public Enum cm_group As Int32
        ''' <summary>
        ''' g_none is 0 and g_count is 7, and the six groups between them take 1 to 6 in order.
        ''' </summary>
        g_none = 0
        g_statusInfo
        g_charge
        g_optimzer
        g_modes
        g_output
        g_battery
        g_count
    End Enum

    '< display hint for parameters
    Public Enum cm_displayHint As Int32
        ''' <summary>
        ''' Every value after dh_none is implicit: dh_list 1, dh_number 2, the nine Led members 3 to
        ''' 11, then dh_checkbox 12 through dh_trackbar 16. Inserting a member renumbers everything
        ''' after it.
        ''' </summary>
        dh_none = 0
        dh_list
        dh_number
        LedOrangeGreen
        LedOrangeRed
        LedOrangeYellow
        LedRedGreen
        LedGreenRed
        LedGreenYellow
        LedYellowGreen
        LedYellowRed
        LedRedYellow
        dh_checkbox
        dh_buttonNO
        dh_buttonNC
        dh_label
        dh_trackbar
    End Enum

    ''' <summary>
    ''' Members are single bits that combine with Or, so Ctrl Or Alt gives &amp;H60000, and And with
    ''' a member tests for that bit.
    ''' </summary>
    Public Enum cm_modifier As Int32
        m_none = 0
        ''' <summary>
        ''' m_shift, Ctrl and Alt use the same bits as Keys.Shift, Keys.Control and Keys.Alt in
        ''' Windows Forms.
        ''' </summary>
        m_shift = &H10000
        Ctrl = &H20000
        Alt = &H40000
    End Enum


    ''' <summary>
    ''' Implicit values run from 0 to 10, so ev_chipTypeChanged is 10, and reordering the members
    ''' would misread native events.
    ''' </summary>
    Public Enum cm_notify As Int32
        ev_dataChanged = 0 'param has been changed
        ev_ifxDisconnect   'interface has disconnected
        ev_ifxConnect      'interface has connected
        ev_devDisconnect   'device has disconnected
        ev_devConnect      'device has connected
        ev_defaultChanged  'param default value has changed (param = changed value param)
        ev_updateFlagChanged 'param update flag has changed
        ev_definitionChanged 'param caption, shortcut, description or range has changed   (param = changed value param)
        ev_readabilityChanged 'param is set readable or not readible (param = changed value param)
        ev_writabilityChanged 'param is set writable or not writable (param = changed value param)
        ev_chipTypeChanged 'chip type changed.. everything has to be updated (param = chipType as uint)
    End Enum

    ''' <summary>
    ''' The attribute makes the marshalled pointer Cdecl to match the imports, and event_type
    ''' arrives as the Int32 value of a cm_notify member.
    ''' </summary>
    <UnmanagedFunctionPointer(CallingConvention.Cdecl)> _
    Public Delegate Sub cm_notify_function_t(ByVal param As UInteger, ByVal event_type As cm_notify)

    '< error codes
    Public Enum cm_result As Int32
        ''' <summary>
        ''' Ok is the only success code. The others follow at 1 to 10, cm_count (11) marks the end
        ''' of that list, and the MIF results follow at 12 to 16.
        ''' </summary>
        Ok = 0
        cm_badParam     'e.g. paramNo
        cm_badAddress		'e.g. accessing register address higher then 3F
        cm_readErr      'low level Interface error or timeout
        cm_writeErr     'low level Interface error or timeout
        NoIfx		    'no Interface opened
        NoDrv        'no Driver installed
        NoCon		    'no Device connected
        Mem		      'memory overflow
        Io           'reading File failed
        cm_unknown      'unknown result received cause an exception
        cm_count
        ' The results of reading and writing a MIF, after the end of the list above.
        cmIllegalName   'file name empty or malformed
        cmFailed        'malformed line (errRef = line number)
        cmBadHeader     'wrong header line
        cmBadDimension  'WIDTH or DEPTH other than 8 and 64
        cmOpenError     'file could not be opened or created (errRef = error number)
        ''' <summary>
        ''' These four aliases share values with earlier members, so Select Case cannot tell
        ''' cmReadError from Io. Which meaning applies depends on whether a MIF call returned it,
        ''' and ToString may print either name.
        ''' </summary>
        cmOK = Ok
        cmBadAddress = cm_badAddress 'errRef = the address
        cmReadError = Io 'errRef = error number
        cmOutOfMemory = Mem
    End Enum

    ''' <summary>
    ''' Values -1 to 3 must match the native chip type enum, and ct_count (4) is a loop bound.
    ''' ev_chipTypeChanged delivers one of these as a UInteger, so convert it with CType(param,
    ''' cm_chipType).
    ''' </summary>
    Public Enum cm_chipType As Int32
        Nbm7100A = 0
        Nbm7100B
        Nbm5100A
        Nbm5100B
        ct_count
        ''' <summary>
        ''' Declared after ct_count with an explicit -1, so the implicit numbering still leaves
        ''' ct_count at 4.
        ''' </summary>
        no_chip = -1
        ''' <summary>
        ''' open5100 and closed5100 share values with Nbm5100A and Nbm5100B, so they compare equal
        ''' to those members.
        ''' </summary>
        open5100 = Nbm5100A
        closed5100 = Nbm5100B
    End Enum

#End Region

End Module
