-- Datos de prueba: 12 periodistas en Comercio Exterior (CE) y 3 en Exposign (SG).
USE evlarix
GO
INSERT INTO Visitantes (Nombre, Apellido, [Nombre de medio]) VALUES
('Lucía', 'Pérez', 'Diario Ámbito'), ('Martín', 'Gómez', 'Clarín'), ('Ana', 'Ruiz', 'La Nación'),
('Pedro', 'Sosa', 'Página 12'), ('Julia', 'Díaz', 'El Cronista'), ('Tomás', 'Vega', 'Infobae'),
('Carla', 'Ríos', 'Perfil'), ('Diego', 'Luna', 'Télam'), ('Sofía', 'Paz', 'Radio Mitre'),
('Bruno', 'Ortiz', 'TN'), ('Elena', 'Mora', 'Comercio y Justicia'), ('Zoe', 'Alba', 'Revista Comex')
GO
USE aolsg2006
GO
INSERT INTO Visitantes (Nombre, Apellido, [Nombre de medio]) VALUES
('Raúl', 'Castro', 'Revista Sign'), ('Inés', 'Blanco', 'Gráfica Hoy'), ('Hugo', 'Núñez', 'Publicidad y Medios')
GO
