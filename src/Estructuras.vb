''' <summary>
''' Registros de las tablas que los formularios y modSyroRex comparten, y el tipo de fecha con el que
''' se facturan los albaranes.
''' </summary>
Public Structure datEmp
    Public Emp_Id As Long
    Public Nombre, Direccion, CodPostal, Poblacion, Provincia, NIF, Telefono1, Telefono2, WWW, Email, Banco, BIC, IBAN As String
End Structure

Public Structure datCli
    ''' <summary>
    ''' A Cl_Id of 0 means no client is loaded. NuevoAlbaranDat then starts a fully blank note, and
    ''' GuardarAlbaran refuses to save.
    ''' </summary>
    Public Cl_Id, FP_Id, RIva_Id As Long
    Public Codigo, Nombre, Direccion, CodPostal, Poblacion, Provincia, NIF, Telefono1, Telefono2, WWW, Email, Banco, BIC, IBAN As String
    Public ObservInt, ObservAlb, ObservFra As String
    Public ImpAlbValor As Boolean
End Structure

Public Structure datProv
    Public Prov_Id As Long
End Structure

Public Structure datProd
    Public Prod_Id, Fam_Id, Iva_Id As Long
    Public Codigo, Nombre, FNemo, FNombre As String
    Public Unidades, Precio, Dto, Iva As Double
End Structure

Public Structure datFam
    Public Fam_Id As Long
    Public Nombre, Nemo As String
End Structure

''' <summary>
''' AbrirAlbaran fills all six fields from the FP row of the note, while new notes copy them from
''' regFPdef.
''' </summary>
Public Structure datFP
    Public FP_Id As Long
    Public Nombre, DM As String
    Public Plazos, PDias, MDias As Integer
End Structure

Public Structure datIva
    Public Iva_Id As Long
    Public Nombre As String
    Public Iva, Rec As Double
    Public Base, cIva, cRec As Double       ' Acumulados del desglose de IVA
End Structure

Public Structure datAlb
    ''' <summary>
    ''' Alb_Id 0 marks a note not yet stored, so GuardarAlbaran inserts it and reads the new id back
    ''' by numero. FraNum above 0 is the invoice number, and 0 or less means not invoiced. A RIva_Id
    ''' of 3 makes the save replace each line's VAT with the default. numero is set to 0 when a save
    ''' is refused or fails.
    ''' </summary>
    Public Alb_Id, Cl_Id, FP_Id, RIva_Id, numero, FraNum As Long
    Public fecha As Date
    Public ObservAlb, ObservAlbImpr, ObservFra As String
    ''' <summary>
    ''' base, CuotaIVA and Importe are filled from the form's totals just before the row is written.
    ''' </summary>
    Public base, Iva, CuotaIVA, Importe As Double
End Structure

Public Structure datFra
    Public Fra_Id, Cl_Id, FP_Id, RIva_Id, numero As Long
    Public fecha As Date
    Public ObservFra, ObservFraImpr As String
    Public base, Iva, CuotaIVA, Importe As Double
End Structure

Public Structure datCFra
    Public CFra_Id As Integer
    Public Nombre, Doc As String
End Structure

Public Structure datCDFra
    Public Linea As Integer
    Public Doc, Concepto As String
    Public Fam_Id, Prod_Id, Iva_Id As Long
    Public Unidades, Precio, Dto, Importe As Double
End Structure

Public Structure datRec
    Public Rec_Id, Cl_Id, ER_Id As Long
    Public numero As String
    Public NPlazo, TPlazo As Integer
    Public Importe As Double
    Public fecha, Vto As Date
End Structure

Public Structure datER
    Public ER_Id As Long
    Public Nombre As String
End Structure

Public Structure datRIva
    Public RIva_Id As Long
    Public Nombre As String
End Structure

Public Structure datLibIngresos
    Public Id As Long
End Structure

Public Structure datLibGastos
    Public Id As Long
End Structure

Public Structure datCoIng
    Public Id As Long
End Structure

Public Structure datCoGas
    Public Id As Long
End Structure

Public Structure datLIIva
    Public Id As Long
End Structure

Public Structure datLGIva
    Public Id As Long
End Structure

Public Structure datInmov
    Public Id As Long
End Structure

''' <summary>
''' The form passes FechaAlbaran to FacturarAlbaran both when invoicing a note and when refreshing
''' an already invoiced one.
''' </summary>
Public Enum FechaFra
    FechaAlbaran = 0
    FechaIntro = 1
    FechaUltimaFactura = 2
End Enum
