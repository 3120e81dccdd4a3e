CREATE TABLE TBLEMPRESAS (
    ActividadEconomica VARCHAR(255) NULL,
    Actualizacion_pyg DECIMAL(18,2) NULL,
    Actualizacioncostomercancia INT NULL,
    Actualizar_pos INT NULL,
    Autoretenedor INT NULL,
    CODIGO_EMP VARCHAR(50) NOT NULL,
    Carteraclientesfacturacion INT NULL,
    Cod_departamento VARCHAR(255) NULL,
    Despachos INT NULL,
    Direccion VARCHAR(255) NULL,
    Dsn VARCHAR(255) NULL,
    Email VARCHAR(255) NULL,
    Empresapyg VARCHAR(255) NULL,
    Enviarfacturacioncartera INT NULL,
    Grancontribuyente INT NULL,
    Loginbd VARCHAR(255) NULL,
    Motor DECIMAL(18,0) NULL,
    Nit VARCHAR(255) NULL,
    Nombre VARCHAR(255) NULL,
    PBVCompras INT NULL,
    Pais DECIMAL(18,2) NULL,
    Passwordbd VARCHAR(255) NULL,
    Proveedor VARCHAR(255) NULL,
    Retieneica INT NULL,
    Seguridadintegrada VARCHAR(255) NULL,
    Seguridadpersistente VARCHAR(255) NULL,
    Tempario_default VARCHAR(255) NULL,
    Ubicacion DECIMAL(18,2) NULL,
    Wsordenescompras INT NULL,
    Wspedidosclientes INT NULL,
    PRIMARY KEY (CODIGO_EMP)
)
GO

CREATE TABLE TBLINICIO (
    Nit VARCHAR(50) NOT NULL,
    Valor INT NULL,
    PRIMARY KEY (Nit)
)
GO
