' Registers two interactive database procedures, a charge and a credit, together with their input
' parameters, through the CoreFoundation procedure catalogue. Both definitions call the same
' stored procedure, SP_CARGOCREDITOSOCIO, and differ only in which of its two amount positions
' receives @MONTO and which receives a literal 0. CreateProcedures runs the charge registration
' first and then the credit registration. Each registration saves the procedure record first, then
' its parameters under the returned id, then reloads the record to update its base stored
' procedure.
Imports DevExpress.XtraSplashScreen

Namespace BusinessLayer
    ''' <summary>
    ''' Holds no fields, so each registration method builds its own data-access objects and can be
    ''' called on its own.
    ''' </summary>
    Public Class CLS_PROCEDURESDE

        Sub New()

        End Sub
        ''' <summary>
        ''' Shows progress on the DevExpress wait form only when one is already visible, then
        ''' registers the charge before the credit.
        ''' </summary>
        Public Sub CreateProcedures()
            If SplashScreenManager.Default.IsSplashFormVisible Then
                SplashScreenManager.Default.SetWaitFormDescription("Verificando procedimientos almacenados...")
            End If
            cargoSocio()
            creditoSocio()
        End Sub
        ''' <summary>
        ''' Returns the saved procedure id, or 0 when StoreProcedureExists reports that "CargoSocio"
        ''' already exists, because IdPro is never assigned in that case.
        ''' </summary>
        Public Function cargoSocio() As Int32
            Dim IdPro As Int32
            ' The whole registration is skipped when the existence check passes, so an existing
            ' definition is never overwritten.
            If PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("CargoSocio") = False Then
                Dim bookDao As CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL
                bookDao = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL
                Dim book As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo
                book = bookDao.GetEntityObjects("CargoSocio")
                Dim Param As CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProgramParametersBAL
                Param = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProgramParametersBAL
                Dim NewParam As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProgramParametersInfo
                NewParam = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProgramParametersInfo
                ' A missing record or an Id of 0 or less counts as not found, and a fresh object
                ' is used; otherwise the existing record's Id is kept so that Save updates it.
                If book Is Nothing OrElse book.Id <= 0 Then
                    book = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo
                End If
                book.Code = "CargoSocio"
                book.Name = "CargoSocio"
                book.Description = "CargoSocio"
                ' The amount goes in the fourth argument and the literal 0 in the fifth;
                ' creditoSocio swaps these two positions.
                book.StoredProcedure = "EXEC [SP_CARGOCREDITOSOCIO] @TARJETA, @PVENTA, @NUMREF, @MONTO, 0, @USUARIO"
                book.InteractiveMode = True
                book.ConfirmationMenssage = "¿Desea aplicar el cargo?"
                IdPro = bookDao.Save(book)
                ' Parameters are written only when Save returned a positive id, since each
                ' parameter is keyed by ProcedureId.
                If IdPro > 0 Then
                    NewParam.ProcedureId = IdPro
                    NewParam.Name = "@TARJETA"
                    ' One NewParam object is reused for all five parameters, so any property that
                    ' is not reassigned carries over to the next Save. Any exception from the
                    ' lookup, including one raised by reading Id from a missing result, sets Id to
                    ' 0, the same "not yet stored" marker used for the procedure record.
                    Try
                        NewParam.Id = Param.GetEntityObjects(NewParam.Name, NewParam.ProcedureId).Id
                    Catch ex As Exception
                        NewParam.Id = 0
                    End Try
                    NewParam.Description = "TARJETA"
                    NewParam.Comparator = "="
                    NewParam.Type = "ENTRADA"
                    NewParam.FieldType = "TEXTO"
                    Param.Save(NewParam)
                    NewParam.ProcedureId = IdPro
                    NewParam.Name = "@PVENTA"
                    Try
                        NewParam.Id = Param.GetEntityObjects(NewParam.Name, NewParam.ProcedureId).Id
                    Catch ex As Exception
                        NewParam.Id = 0
                    End Try
                    NewParam.Description = "HOTEL"
                    NewParam.Comparator = "="
                    NewParam.Type = "ENTRADA"
                    NewParam.FieldType = "TEXTO"
                    ' This help id stays on NewParam after this Save, which is why @NUMREF resets
                    ' it below.
                    NewParam.IdHelp = Satelites.DineroElectronico.BussinesLayer.CLS_PuntosDeVentaBAL.GetOrCreateHelpHoteles()
                    Param.Save(NewParam)
                    NewParam.ProcedureId = IdPro
                    NewParam.Name = "@NUMREF"
                    Try
                        NewParam.Id = Param.GetEntityObjects(NewParam.Name, NewParam.ProcedureId).Id
                    Catch ex As Exception
                        NewParam.Id = 0
                    End Try
                    NewParam.Description = "REFERENCIA"
                    NewParam.Comparator = "="
                    NewParam.Type = "ENTRADA"
                    NewParam.FieldType = "TEXTO"
                    ' Without this reset, @NUMREF and @MONTO would inherit the hotel help list
                    ' from @PVENTA.
                    NewParam.IdHelp = 0
                    Param.Save(NewParam)
                    NewParam.ProcedureId = IdPro
                    NewParam.Name = "@MONTO"
                    Try
                        NewParam.Id = Param.GetEntityObjects(NewParam.Name, NewParam.ProcedureId).Id
                    Catch ex As Exception
                        NewParam.Id = 0
                    End Try
                    NewParam.Description = "CARGO"
                    NewParam.Comparator = "="
                    NewParam.Type = "ENTRADA"
                    NewParam.FieldType = "TEXTO"
                    Param.Save(NewParam)
                    NewParam.ProcedureId = IdPro
                    NewParam.Name = "@USUARIO"
                    Try
                        NewParam.Id = Param.GetEntityObjects(NewParam.Name, NewParam.ProcedureId).Id
                    Catch ex As Exception
                        NewParam.Id = 0
                    End Try
                    NewParam.Description = "USUARIO"
                    NewParam.Comparator = "="
                    NewParam.Type = "ENTRADA"
                    NewParam.FieldType = "TEXTO"
                    ' @USUARIO is saved last so that this flag does not carry over to any other
                    ' parameter of this procedure.
                    NewParam.EnvironmentVariable = 1
                    Param.Save(NewParam)
                    ' Reloads the record by IdPro instead of passing the local book, so the update
                    ' sees the stored state after all parameter saves.
                    bookDao.UpdateBaseStoredProcedure(bookDao.GetEntityObjects(IdPro))
                End If
            End If
            ' Example: when the procedure already exists, the result is 0. When Save returns -1,
            ' the result is -1 and no parameters are written.
            Return IdPro
        End Function
        ''' <summary>
        ''' Mirrors cargoSocio for the credit side, with the same existence check, parameter order
        ''' and return rules, and returns 0 when "CreditoSocio" already exists.
        ''' </summary>
        Public Function creditoSocio() As Int32
            Dim IdPro As Int32
            If PROCNASA.DataAccess.SqlHelper.StoreProcedureExists("CreditoSocio") = False Then
                Dim bookDao As CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL
                bookDao = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL
                Dim book As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo
                book = bookDao.GetEntityObjects("CreditoSocio")
                Dim Param As CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProgramParametersBAL
                Param = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProgramParametersBAL
                Dim NewParam As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProgramParametersInfo
                NewParam = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProgramParametersInfo
                ' Reuses the stored record when it is found by code, so a repeat run updates the
                ' record instead of creating a second one.
                If book Is Nothing OrElse book.Id <= 0 Then
                    book = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo
                End If
                book.Code = "CreditoSocio"
                book.Name = "CreditoSocio"
                book.Description = "CreditoSocio"
                ' Here the fourth argument is 0 and @MONTO fills the fifth, which is the only
                ' difference from the charge call.
                book.StoredProcedure = "EXEC [SP_CARGOCREDITOSOCIO] @TARJETA, @PVENTA, @NUMREF, 0, @MONTO, @USUARIO"
                book.InteractiveMode = True
                book.ConfirmationMenssage = "¿Desea aplicar el credito?"
                IdPro = bookDao.Save(book)
                ' Guarded the same way as the charge, so a failed save leaves the parameters
                ' untouched.
                If IdPro > 0 Then
                    NewParam.ProcedureId = IdPro
                    NewParam.Name = "@TARJETA"
                    ' Because NewParam is shared across all five parameters, each block must
                    ' reassign every property that differs; the Id lookup decides between updating
                    ' an existing parameter and storing it with Id 0.
                    Try
                        NewParam.Id = Param.GetEntityObjects(NewParam.Name, NewParam.ProcedureId).Id
                    Catch ex As Exception
                        NewParam.Id = 0
                    End Try
                    NewParam.Description = "TARJETA"
                    NewParam.Comparator = "="
                    NewParam.Type = "ENTRADA"
                    NewParam.FieldType = "TEXTO"
                    Param.Save(NewParam)
                    NewParam.ProcedureId = IdPro
                    NewParam.Name = "@PVENTA"
                    Try
                        NewParam.Id = Param.GetEntityObjects(NewParam.Name, NewParam.ProcedureId).Id
                    Catch ex As Exception
                        NewParam.Id = 0
                    End Try
                    NewParam.Description = "HOTEL"
                    NewParam.Comparator = "="
                    NewParam.Type = "ENTRADA"
                    NewParam.FieldType = "TEXTO"
                    ' Only @PVENTA receives the hotel help id; the next block clears it again.
                    NewParam.IdHelp = Satelites.DineroElectronico.BussinesLayer.CLS_PuntosDeVentaBAL.GetOrCreateHelpHoteles()
                    Param.Save(NewParam)
                    NewParam.ProcedureId = IdPro
                    NewParam.Name = "@NUMREF"
                    Try
                        NewParam.Id = Param.GetEntityObjects(NewParam.Name, NewParam.ProcedureId).Id
                    Catch ex As Exception
                        NewParam.Id = 0
                    End Try
                    NewParam.Description = "REFERENCIA"
                    NewParam.Comparator = "="
                    NewParam.Type = "ENTRADA"
                    NewParam.FieldType = "TEXTO"
                    ' Clears the help id carried over from @PVENTA before @NUMREF and @MONTO are
                    ' saved.
                    NewParam.IdHelp = 0
                    Param.Save(NewParam)
                    NewParam.ProcedureId = IdPro
                    NewParam.Name = "@MONTO"
                    Try
                        NewParam.Id = Param.GetEntityObjects(NewParam.Name, NewParam.ProcedureId).Id
                    Catch ex As Exception
                        NewParam.Id = 0
                    End Try
                    NewParam.Description = "Credito"
                    NewParam.Comparator = "="
                    NewParam.Type = "ENTRADA"
                    NewParam.FieldType = "TEXTO"
                    Param.Save(NewParam)
                    NewParam.ProcedureId = IdPro
                    NewParam.Name = "@USUARIO"
                    Try
                        NewParam.Id = Param.GetEntityObjects(NewParam.Name, NewParam.ProcedureId).Id
                    Catch ex As Exception
                        NewParam.Id = 0
                    End Try
                    NewParam.Description = "USUARIO"
                    NewParam.Comparator = "="
                    NewParam.Type = "ENTRADA"
                    NewParam.FieldType = "TEXTO"
                    ' This is set only on the final parameter, so the earlier parameters keep the
                    ' default value from the new object.
                    NewParam.EnvironmentVariable = 1
                    Param.Save(NewParam)
                    ' The procedure is fetched again by id so the base procedure update reflects
                    ' the saved record and its parameters.
                    bookDao.UpdateBaseStoredProcedure(bookDao.GetEntityObjects(IdPro))
                End If
            End If
            ' Returns 0 when the existence check passed, otherwise whatever Save returned.
            Return IdPro
        End Function
    End Class
End Namespace
